namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Represents the Brivelin file header, which id's a file as being a brivelin file
	/// </summary>
	public class BrivelinHeader
	{
		private int versionHigh;
		private int versionLow;
		private uint fileLength;
		private FourCC signature = new FourCC();

		/// <summary>
		/// standard constructor
		/// </summary>
		public BrivelinHeader() { }

		/// <summary>
		/// the 4char signature of the file
		/// </summary>
		public FourCC Signature
		{
			get { return ( signature); }
			set { signature = value; }
		}

		/// <summary>
		/// the major revision level stored in the file
		/// </summary>
		public int VersionHigh
		{
			get { return ( versionHigh); }
			set { versionHigh = value;	}
		}

		/// <summary>
		/// the minor revision level stored in the file
		/// </summary>
		public int VersionLow
		{
			get { return ( versionLow); }
			set { versionLow = value; }
		}

		/// <summary>
		/// the length of the file this header is stored in, in bytes
		/// </summary>
		public int FileLength
		{
			get { return ( (int)fileLength); }
			set { fileLength = (uint)value; }
		}

		/// <summary>
		/// Creates a FileChunk from the current header parameters
		/// </summary>
		/// <returns>a valid file chunk</returns>
		public FileChunk CreateChunk()
		{
			FileChunk retVal = null;

			try
			{
				retVal = new FileChunk( signature);
				if ( WriteChunk( retVal))
					return ( retVal);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( this, A.PC.L(15645), ex, LoggingType.ExceptionCaught);
			}
			
			if ( retVal != null)
			{
				retVal.Close();
				retVal.Dispose();
			}
			
			return ( null);
		}

		/// <summary>
		/// writes the Brivelin header information to the chunk (will override all existing data)
		/// </summary>
		/// <param name="theChunk">chunk to write the information to</param>
		/// <returns>true if writing the header information worked</returns>
		public bool WriteChunk( FileChunk theChunk)
		{
			if ( theChunk == null)
				throw new BaseArgumentNullException( A.PC.L( 15672));

			try
			{
				System.IO.BinaryWriter br = theChunk.OpenWrite();

				br.Write( (byte)versionHigh);
				br.Write( (byte)versionLow);
				br.Write( fileLength);
				
				theChunk.Close();

				return ( true);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( this, A.PC.L( 15689), ex, LoggingType.ExceptionCaught);
				theChunk.Close();
			}
			
			return ( false);
		}

		/// <summary>
		/// reads header information from a chunk, overriding the current settings
		/// </summary>
		/// <param name="theChunk">chunk containing the information</param>
		/// <returns>true if the information could be retrieved</returns>
		public bool DecodeChunk( FileChunk theChunk)
		{
			if ( theChunk == null)
				throw new BaseArgumentNullException( A.PC.L( 15672));

			signature = theChunk.ChunkID;

			System.IO.BinaryReader br = theChunk.OpenRead();

			try
			{
				versionHigh = br.ReadByte();
				versionLow = br.ReadByte();
				fileLength = br.ReadUInt32();

				theChunk.Close();

				return ( true);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( this, A.PC.L( 15732), ex.Message, LoggingType.ExceptionCaught);
				theChunk.Close();
			}

			return ( false);
		}
	}
}
