/*
 * Holds a four-character code packed into a 32-bit value, one character per byte, with the first
 * character in the lowest byte. It can be built from characters, a string, a raw value, or by
 * reading four bytes from a reader or stream, and written back the same way. Reads and writes log
 * failures, restore the stream position and return false. Equality and hashing use the packed
 * value only.
 */
using System;
using System.IO;

namespace Brivelin.PrilaZo.IO
{
	// FourCC Signature for "RIFF-Style" headers.

	public class FourCC
	{
		/// <summary>
		/// 0xffffffff marks a code that was never set; a constructor whose read fails leaves it in
		/// place.
		/// </summary>
		uint _id = 0xffffffff;

		// Construction

		public FourCC()
		{
		}
		public FourCC(FourCC other)
		{
			_id = other._id;
		}
		public FourCC(char c1, char c2, char c3, char c4)
		{
			_id = Encode(c1,c2,c3,c4);
		}
		public FourCC(string id)
		{
			_id = Encode(id);
		}
		public FourCC(uint id)
		{
			_id = id;
		}
		public FourCC(BinaryReader br)
		{
			bool read = Read(br);
		}
		public FourCC(Stream inStream)
		{
			bool read = Read(inStream);
		}

		// Public properties

		public uint CodeValue    { set { _id = value; } get { return _id; } }
		public string CodeString {	set { _id = Encode(value); } get { return ToString(); } }

		// Public public public

		public override string ToString()
		{
			string result;
			Decode(_id, out result);
			return result;
		}

		public override int GetHashCode()
		{
			// XOR with -1 is a bitwise NOT of the packed value.
			return (int) _id ^ -1;
		}

		public override bool Equals(object obj)
		{
			if (obj == null)
				return false;
			FourCC other = obj as FourCC;
			if (other == null)
				return false;
			return other._id == _id;
		}


		// Fun  with  Binary  buffers

		public bool Read(BinaryReader br)
		{
			if (br == null)
				throw new BaseArgumentNullException( "br" );
            var startPos = br.BaseStream.Position;
			try {
				// BinaryReader reads little-endian, so the first byte in the stream becomes c1,
				// matching Encode.
				uint val = br.ReadUInt32();
				_id = val;
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Could  not  read  from  Binary  Reader", ex, LoggingType.ExceptionCaught);
				// Getting and restoring Position requires a seekable stream; restoring lets the
				// caller retry from the same place.
				br.BaseStream.Position = startPos;
				return false;
			}
		}

		public bool Read(Stream inStream)
		{
			if (inStream == null)
				throw new BaseArgumentNullException( "inStream" );
			long startPos = inStream.Position;
			try {
				var br = new BinaryReader(inStream);
				uint val = br.ReadUInt32();
				_id = val;
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Could  not  read  from  Stream", ex, LoggingType.ExceptionCaught);
				inStream.Position = startPos;
				return false;
			}
		}

		public bool Write(BinaryWriter bw)
		{
			if (bw == null)
				throw new BaseArgumentNullException( "bw" );
			long startPos = bw.BaseStream.Position;
			try {
				bw.Write(_id);
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Could  not  write  to  OutStream!", ex, LoggingType.ExceptionCaught);
				bw.BaseStream.Position = startPos;
				return false;
			}
		}

		public bool Write(Stream inStream)
		{
			if (inStream == null)
				throw new BaseArgumentNullException( "inStream" );
			long startPos = inStream.Position;
			try {
				BinaryWriter bw = new BinaryWriter(inStream);
				bw.Write(_id);
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Could  not  write  to  OutStream!", ex, LoggingType.ExceptionCaught);
				inStream.Position = startPos;
				return false;
			}
		}

		public static bool operator == (FourCC f1, FourCC f2)
		{
			//Allow use with null
			if (ReferenceEquals(f1, f2))
				return true;
			// After the reference check, exactly one null operand means unequal; the casts to
			// object keep this from calling the operator again.
			if ((object)f1 == null || (object)f2 == null)
				return false;

			return f1.Equals(f2);
		}

		public static bool operator != (FourCC f1, FourCC f2)
		{
			return !(f1==f2);
		}


		// Static  helpers.

		public static uint Encode(char c1,char c2,char c3,char c4)
		{
            // Example: "RIFF" gives 0x52 | 0x49<<8 | 0x46<<16 | 0x46<<24 = 0x46464952.
            return (uint) c1 | (uint) c2 << 8 | (uint) c3 << 16 | (uint) c4 << 24;
		}

		public static uint Encode(string id)
		{
			// Strings shorter than four characters are rejected; longer ones contribute only their
			// first four.
			if (id == null || id.Length < 4)
				throw new BaseArgumentNullException( "id" );
            return Encode(id[0], id[1], id[2], id[3]);
		}

        public static void Decode(uint ID, out char c1, out char c2, out char c3, out char c4)
        {
            // Each character comes back from one byte, so only values up to 0xFF survive a round
            // trip.
            c4 = (char) (ID >> 24 & 0xFF);
            c3 = (char) (ID >> 16 & 0xFF);
            c2 = (char) (ID >> 8 & 0xFF);
            c1 = (char) (ID & 0xFF);
        }


		public static void Decode(uint ID, out string code)
		{
		    char[] c = new char[4];
		    Decode(ID, out c[0], out c[1], out c[2], out c[3]);
		    code = "";
		    code += c[0];
		    code += c[1];
		    code += c[2];
		    code += c[3];
		}


	}
}
