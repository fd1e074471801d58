/*
 * Loads a string table from a resource embedded in this assembly and reads length-prefixed UTF-16
 * strings out of it by byte offset. The static constructor of DataSecurity fetches the resource
 * and hands the stream to StreamSecurity, which skips a three-byte header and reads a flag byte.
 * Depending on that byte it decrypts the rest with DES, inflates it with Deflate, or does both in
 * that order, and returns the resulting bytes. Decode then works on that array, and every call
 * needs the static constructor to have filled it. DataHash is a separate 32-bit FNV-style string
 * hash.
 */
using System;

using System.Windows.Forms;
using System.IO;

using System.Security.Cryptography;
using System.IO.Compression;
using System.Reflection;


namespace AdlSecurity
{
	internal sealed class DataHash
	{
		/// <summary>
		/// Each character is XORed into the hash, which is then multiplied by the prime, so
		/// overflow simply wraps the value modulo 2^32. A null string gives 0, while an empty
		/// string gives the starting value 2166136261.
		/// </summary>
		internal static UInt32 CalcHash(string sWord)
		{
			UInt32 iHash = 0;
			// FNV hash
			UInt32 iPrime = 16777619;
			UInt32 iINIT = 2166136261;

			if (sWord != null)
			{
				iHash = iINIT;
				for (int i = 0; i < sWord.Length; i++)
				{
					iHash = (((char)sWord[i]) ^ iHash) * iPrime;
				}
			}
			return iHash;
		}
	};

    internal class DataSecurity
    {
        /// <summary>
        /// Filled once by the static constructor and only read after that.
        /// </summary>
        internal static readonly byte[] encodedData;
        
        static DataSecurity()
        {
            if (encodedData == null)
            {
                string fileName = "Q3lEb2NNYW4k"; 
                byte[] filenameBuffer = Convert.FromBase64String(fileName);
                fileName = System.Text.Encoding.UTF8.GetString(filenameBuffer, 0, filenameBuffer.Length);

                Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(fileName);
                encodedData = StreamSecurity.DecommpressData(97L, stream);
            }
        }
        
        public DataSecurity()
		{
		}
        
        /// <summary>
        /// offset must point at a length prefix. In the prefix, a clear top bit means one byte
        /// holding 0–127, top bits 10 mean two bytes holding 14 bits, and top bits 11 mean four
        /// bytes holding 30 bits. For example, 0x81 0x04 gives (0x01&lt;&lt;8)|0x04 = 260 bytes,
        /// which is 130 UTF-16 characters. Interning makes repeated decodes of the same text return
        /// one shared instance.
        /// </summary>
        internal static string Decode(int offset)
        {
            int id = 0;
            
            if ((encodedData[offset] & 0x80) == 0)
            {
                id = encodedData[offset];
                ++offset;
            }
            else if ((encodedData[offset] & 0x40) == 0)
            {
                id = (encodedData[offset] & ~0x80) << 8;
                id |= encodedData[offset + 1];
                
                offset += 2;
            }
            else
            {
                id = (encodedData[offset] & ~0xC0) << 24;
                id |= encodedData[offset + 1] << 16;
                id |= encodedData[offset + 2] << 8;
                id |= encodedData[offset + 3];
                
                offset += 4;
            }
            
            if (id < 1)
            {
                return string.Empty;
            }
            
            string localizedString = System.Text.Encoding.Unicode.GetString(encodedData, offset, id);
            return string.Intern(localizedString);
        }
    }
    
    internal class StreamSecurity
    {
        /// <summary>
        /// Serializes ReadStream, because every call writes into the two shared static
        /// MemoryStreams below.
        /// </summary>
        private static readonly object Locker;
		private static readonly int DecompressDefaultCapacity;
		private static readonly int CompressDefaultCapacity;
        private static readonly MemoryStream decryptData = null;
        private static readonly MemoryStream compressData = null;

		static StreamSecurity()
		{
			StreamSecurity.decryptData = null;
            StreamSecurity.compressData = null;

			// These two extreme values act as markers meaning "no capacity chosen" for the
			// capacity checks in Decomperss.
			StreamSecurity.CompressDefaultCapacity = int.MaxValue;
			StreamSecurity.DecompressDefaultCapacity = int.MinValue;

            StreamSecurity.decryptData = new MemoryStream(0);
            StreamSecurity.compressData = new MemoryStream(0);

			StreamSecurity.Locker = new object();
        }

		internal static byte[] ReadStream(Stream s)
		{
			byte[] data;

			lock (StreamSecurity.Locker)
			{
				{
					data = StreamSecurity.Decomperss(97L, s);
				}
			}

			return data;
		}

		/// <summary>
		/// If taking the lock raises HostProtectionException, the same work is repeated without the
		/// lock.
		/// </summary>
		internal static byte[] DecommpressData(long Id, Stream s)
		{
			try
			{
				return StreamSecurity.ReadStream(s);
			}
			catch (System.Security.HostProtectionException)
			{
				return StreamSecurity.Decomperss(97L, s);
			}
		}

		/// <summary>
		/// The loop discards three header bytes, and the fourth byte is inverted to give the flags.
		/// For example, a stored 0xF5 becomes 0x0A after inversion, which has both 0x02 (decrypt)
		/// and 0x08 (inflate) set. Decrypted data goes into compressData and becomes the input for
		/// the inflate step. With neither flag set, the rest of the input is returned unchanged.
		/// </summary>
		internal static byte[] Decomperss(long Id, Stream stream)
		{
			Stream inStream = stream;
			MemoryStream outStream = null;

			int iPos = 0;
			for (iPos = 1; iPos < 4; iPos++)
			{
				int i = stream.ReadByte();
			}

			// EncryptFlags
			ushort flags = (ushort)stream.ReadByte();
			flags = (ushort)~flags;
			if ((flags & 0x02) != 0)
			{
				System.Security.Cryptography.DESCryptoServiceProvider des = new System.Security.Cryptography.DESCryptoServiceProvider();

				//// IV
				byte[] IV = new byte[8];
				int i = stream.Read(IV, 0, 8);
				des.IV = IV;

				byte[] Key = new byte[8];
				int j = stream.Read(Key, 0, 8);

				//// Check for weak key
				bool weakKey = true;
				foreach (byte c in Key)
				{
					if (c != 0)
					{
						weakKey = false;
						break;
					}
				}
				// If every key byte in the stream is zero, the key is taken from the assembly's
				// public key token instead.
				if (weakKey)
				{
					Key = StreamSecurity.Assembl3rGetKey(Assembly.GetExecutingAssembly());
				}

				des.Key = Key;

				if (compressData == null)
				{
					if (StreamSecurity.CompressDefaultCapacity == int.MaxValue)
					{
						compressData.Capacity = (int)stream.Length;
					}
					else
					{
						compressData.Capacity = StreamSecurity.CompressDefaultCapacity;
					}
				}
				compressData.Position = 0;

				////DecryptingStream
				ICryptoTransform cryptoTransform = des.CreateDecryptor();
				int size = cryptoTransform.InputBlockSize;
				int compressBlockSize = cryptoTransform.OutputBlockSize;

				byte[] outByte = new byte[cryptoTransform.OutputBlockSize];
				byte[] inByte = new byte[cryptoTransform.InputBlockSize];

				int pos = (int)stream.Position;
				// All full blocks except the last are decrypted here. The remainder then goes
				// through TransformFinalBlock so that padding is handled.
				while ((pos + size) < stream.Length)
				{
					stream.Read(inByte, 0, size);
					int iDecrypted = cryptoTransform.TransformBlock(inByte, 0, size, outByte, 0);
					compressData.Write(outByte, 0, iDecrypted);
					pos += size;
				}
				int left = stream.Read(inByte, 0, (int)(stream.Length - pos));

				byte[] decryptedFinalBlock = cryptoTransform.TransformFinalBlock(inByte, 0, (int)(stream.Length - pos));
				compressData.Write(decryptedFinalBlock, 0, decryptedFinalBlock.Length);

				inStream = compressData;
				inStream.Position = 0;

				outStream = compressData;
			}
			////decompress
			if ((flags & 0x08) != 0)
			{
				if (decryptData == null)
				{
					if (StreamSecurity.DecompressDefaultCapacity == int.MinValue)
					{
						decryptData.Capacity = (int)inStream.Length * 2;
					}
					else
					{
						decryptData.Capacity = StreamSecurity.DecompressDefaultCapacity;
					}
				}
				decryptData.Position = 0;

				DeflateStream gzip = new DeflateStream(inStream, CompressionMode.Decompress);

				int chunkSize = 1000;
				int bytesRead;
				byte[] decompressionBuffer = new byte[chunkSize];
				do
				{
					bytesRead = gzip.Read(decompressionBuffer, 0, chunkSize);
					if (bytesRead > 0)
					{
						decryptData.Write(decompressionBuffer, 0, bytesRead);

					}
				}
				while (bytesRead >= chunkSize);

				outStream = decryptData;
			}

			if (outStream != null)
			{
				return outStream.ToArray();
			}

			byte[] uncompressedData = new byte[inStream.Length - inStream.Position];
			inStream.Read(uncompressedData, 0, uncompressedData.Length);
			return uncompressedData;
		}

		/// <summary>
		/// Takes the 16 hex digits after "PublicKeyToken=" and turns them into 8 bytes. A missing
		/// token, a value of "null", or any exception gives null. The bytes are reversed from
		/// BitConverter's order so they follow the text, so "0123456789abcdef" becomes 01 23 45 67
		/// 89 AB CD EF.
		/// </summary>
		private static byte[] Assembl3rGetKey(Assembly asbl)
		{
			try
			{
				string AsblName = asbl.FullName;
				int pos = AsblName.IndexOf("PublicKeyToken=");
				if (pos < 0)
				{
					pos = AsblName.IndexOf("publickeytoken=");
				}

				if (pos < 0)
				{
					return null;
				}

				pos += "PublicKeyToken=".Length;
				if (AsblName[pos] == 'n' || AsblName[pos] == 'N')
				{
					return null;
				}

				string PublicKeyToken = AsblName.Substring(pos, 16);
				long res = Int64.Parse(PublicKeyToken, System.Globalization.NumberStyles.HexNumber);

				byte[] ba = BitConverter.GetBytes(res);
				Array.Reverse(ba);
				return ba;
			}
			catch
			{
			}

			return null;
		}
	};
}
