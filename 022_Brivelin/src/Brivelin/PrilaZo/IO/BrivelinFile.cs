namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Representation of a Brivelin file
	/// </summary>
	public class BrivelinFile : ChunkedFile
	{
		private readonly BrivelinHeader header = new BrivelinHeader();
		private bool compressed = true;

		/// <summary>
		/// standard constructor
		/// </summary>
		public BrivelinFile() { }

		/// <summary>
		/// gets the header of this brivelin file
		/// </summary>
		public BrivelinHeader Header
		{
			get { return ( header ); }
		}

		/// <summary>
		/// determine whether the data should be compressed when saving to a file
		/// </summary>
		public bool Compressed
		{
			get { return ( compressed ); }
			set { compressed = value; }
		}

		/// <summary>
		/// will attempt to repair a read operation where the header would be corrupted, skipping anything that's not a chunk
		/// </summary>
		/// <param name="inStream">the file stream to operate on</param>
		/// <returns>true if it's been repaired</returns>
		public bool TryRepairRead( System.IO.Stream inStream)
		{
			System.IO.BinaryReader	br = new System.IO.BinaryReader( inStream);

			long startingPosition = br.BaseStream.Position;

			try
			{
				System.Collections.Generic.List<uint>	iChunkStartOffsets = new System.Collections.Generic.List<uint>();
				uint								checkValue = 0;
				FourCC								tempFourCC = new FourCC();

				// find all offsets identifying the start of a legal chunk
				while ( br.BaseStream.Position < br.BaseStream.Length)
				{
					checkValue = ( checkValue >> 8) | ( (uint)( br.ReadByte()) << 24);
					tempFourCC.CodeValue = checkValue;

					if ( BrivelinChunkIDs.IsValidChunkID( tempFourCC))
						iChunkStartOffsets.Add( (uint)( br.BaseStream.Position - 4));
				}

				if ( iChunkStartOffsets.Count == 0)
					return ( false);

				// store the end of the file as an offset as well
				iChunkStartOffsets.Add( (uint)( br.BaseStream.Length));

				// rewind to the beginning
				br.BaseStream.Position = startingPosition;

				// clear the chunk collection
				this.Chunks.Clear();

				for ( int i = 0; i < iChunkStartOffsets.Count - 1; ++i)
				{
					// seek the file to the chunk start position
					br.BaseStream.Position = iChunkStartOffsets[i];

					// read [ID:4][Len:4] ... [Data:Len-12B] ... [CRC32:4]
					checkValue = br.ReadUInt32();

					// skip the 4byte length information
					br.ReadUInt32();

					// we'll skip the length information BTW read the adjusted amount of data
					uint toRead = ( iChunkStartOffsets[i + 1] - iChunkStartOffsets[i]) - 12;

					byte[] iData = br.ReadBytes( (int)toRead);
					int result = this.Chunks.Add( new FileChunk( new FourCC( checkValue), iData));
				}

				// if the file signature of this brivelin file isn't registered by the IOManager, it is not considered valid
				if ( IOManager.IsRegisteredSignature( this.Chunks[0].ChunkID) == false)
					return ( false);

				// if the filetail isn't the last chunk inside the file, this file is not considered valid
				if ( Chunks[Chunks.Count - 1].ChunkID != BrivelinChunkIDs.CYG_CHUNK_ID_FILETAIL)
					return ( false);

				Chunks.RemoveAt( 0);
				Chunks.RemoveAt( Chunks.Count - 1);

				for ( FileChunk container = this.LocateChunk( BrivelinChunkIDs.CYG_CHUNK_ID_CONTAINER); container != null; container = LocateChunk( BrivelinChunkIDs.CYG_CHUNK_ID_CONTAINER))
				{
					int containerIndex = Chunks.IndexOf( container);
					Chunks.RemoveAt( containerIndex);

					// decode the container data and add every contained chunk to the file, where it was in the file before
					try
					{
						FileChunkList cl = DecodeContainerChunk( container);
						foreach ( FileChunk containedChunk in cl)
							Chunks.Insert( containerIndex++, containedChunk);
					}
					catch ( System.Exception ex)
					{
						Logging.Log( this, A.PC.L( 15036), ex, LoggingType.ExceptionCaught);
						// and just abort the container decoding, keep all data read so far, it's better than throwing away everything because of a corrupt container
					}
				}

				return ( true);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( this, A.PC.L(15036), ex, LoggingType.ExceptionCaught);
			}

			br.BaseStream.Position = startingPosition;
			return ( false);
		}

		/// <summary>
		/// reads a Brivelin file from a stream
		/// </summary>
		/// <param name="br">the binary reader to read the data from</param>
		/// <returns>true if loading was successful</returns>
		public override bool Read( System.IO.BinaryReader br)
		{
			long startPos = br.BaseStream.Position;
			if ( base.Read( br) == false)
				return ( false);

			long streamLen = br.BaseStream.Position - startPos;

			try
			{
				for ( ; ; )
				{
					// covering normal corruption, two chunks available at minimum
					if ( Chunks.Count < 2)
						break;

					if ( Chunks[0].ChunkData.Length != 6)
						break;

					if ( Chunks[Chunks.Count - 1].ChunkData.Length != 4)
						break;

					// covering the data itself consisting of correct data
					if ( header.DecodeChunk( Chunks[0]) == false)
						break;
					if ( header.FileLength != streamLen)
						break;

					// skip the header chunk: ID, length, two version bytes, file length and chunk crc
					br.BaseStream.Position = startPos + 4 + 4 + 1 + 1 + 4 + 4;
					uint calculatedCRC32 = Crc32.Encode( br.BaseStream, (uint)(streamLen - 34));

					// move past the file tail and read the crc value
					br.BaseStream.Position += 16;
					uint readCRC32 = Chunks[Chunks.Count - 1].OpenRead().ReadUInt32();
					Chunks[Chunks.Count - 1].Close();

					if ( readCRC32 != calculatedCRC32)
						break;

					Chunks.RemoveAt( 0);
					Chunks.RemoveAt( Chunks.Count - 1);

					for ( FileChunk container = this.LocateChunk( BrivelinChunkIDs.CYG_CHUNK_ID_CONTAINER); container != null; container = LocateChunk( BrivelinChunkIDs.CYG_CHUNK_ID_CONTAINER))
					{
						int containerIndex = Chunks.IndexOf( container);
						FileChunkList cl = DecodeContainerChunk( container);

						// we want to keep it at the same location
						Chunks.RemoveAt( containerIndex);
						foreach ( FileChunk containedChunk in cl)
							Chunks.Insert( containerIndex++, containedChunk);
					}

					return ( true);
				}
			}
			catch ( System.Exception ex)
			{
				Logging.Log( this, A.PC.L( 13959), ex, LoggingType.ExceptionCaught);
			}

			br.BaseStream.Position = startPos;
			return ( false);
		}

		/// <summary>
		/// writes the file as a brivelin file
		/// </summary>
		/// <param name="bw">the binary writer to write to</param>
		/// <returns>true if writing was successful</returns>
		public override bool Write( System.IO.BinaryWriter bw)
		{
			FileChunk theHeader = null;
			FileChunk theFileTail = null;
			
			long startPos = bw.BaseStream.Position;

			try
			{
				if ( compressed)
				{
					FileChunkList chunks = new FileChunkList();
					FileChunkList subChunks = new FileChunkList();
					
					theHeader = this.header.CreateChunk();
					if ( theHeader != null)
					{
						chunks.Add( theHeader);
						
						foreach ( FileChunk chunk in Chunks)
						{
							if ( chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW)
								chunks.Add( chunk);
							else
								subChunks.Add( chunk);
						}
						
						if ( subChunks.Count > 0)
						{
							FileChunk theContainer = EncodeContainerChunk( subChunks);
							if ( theContainer != null)
							{
								chunks.Add( theContainer);
							}
							else
							{
								// drop the lists and the header, the uncompressed write builds its own
								try
								{
									chunks.Clear();
									subChunks.Clear();
									theHeader.Close();
									theHeader.Dispose();
								}
								catch
								{
								}
								
								// try to write a non compressed container
								Compressed = false;
								bw.BaseStream.Position = startPos;
								return ( Write( bw));
							}
						}
						
						theFileTail = CreateFileTail( 0);
						if ( theFileTail != null)
						{
							chunks.Add( theFileTail);
							
							foreach ( FileChunk chunk in chunks)
							{
								// roll on error
								if ( chunk.Write( bw) == false)
								{
									bw.BaseStream.Position = startPos;
									return ( false);
								}
							}

							// total amount of data written for the file
							long dataWritten = bw.BaseStream.Position - startPos;

							header.FileLength = (int)dataWritten;
							bool result1 = header.WriteChunk( theHeader);

							// rewind the writer to the begining of the header chunk
							bw.BaseStream.Seek( startPos, System.IO.SeekOrigin.Begin);
							bool result2 = theHeader.Write( bw);

							//compute a CRC32 checksum since we're in the correct position
							// leave out the file tail chunk
							long cDataLength = dataWritten -
								(bw.BaseStream.Position - startPos) - 16;
							uint crc32value = Crc32.Encode( bw.BaseStream, (uint)(cDataLength));

							// then write the crc value
							theFileTail.OpenWrite().Write( crc32value);
							theFileTail.Close();
							bool result3 = theFileTail.Write( bw);

							return ( true);
						}
					}
				}
				else
				{
					theHeader = header.CreateChunk();
					if ( theHeader != null)
					{
						// we HAVE to insert it at the beginning, always
						Chunks.Insert( 0, theHeader);
						
						theFileTail = CreateFileTail( 0);
						if ( theFileTail != null)
						{
							Chunks.Add( theFileTail);
							
							if ( base.Write( bw))
							{
								long dataWritten = bw.BaseStream.Position - startPos;
								header.FileLength = (int)dataWritten;
								bool result = header.WriteChunk( theHeader);
								
								// rewind the writer to the begining of the header chunk
								bw.BaseStream.Seek( startPos, System.IO.SeekOrigin.Begin);
								theHeader.Write( bw);
								
								//compute a CRC32 checksum since we're in the correct position
								long cDataLength = dataWritten - (
									bw.BaseStream.Position - startPos) - 16;
								uint crc32value = Crc32.Encode( bw.BaseStream, (uint)(cDataLength));
								
								// then write the crc value
								theFileTail.OpenWrite().Write( crc32value);
								theFileTail.Close();
								bool result2 = theFileTail.Write( bw);

								// cleanup the chunk list
								Chunks.RemoveAt( 0);
								Chunks.RemoveAt( Chunks.Count - 1);

								return ( true);
							}
						}
					}
				}
			}
			catch ( System.Exception ex)
			{
				Logging.Log( this, A.PC.L(14315), ex, LoggingType.ExceptionCaught);
			}
			
			// don't mess up something else on a fail here...
			bw.BaseStream.Position = startPos;
			
			// remove the file tail and header again
			if ( theHeader != null)
				Chunks.Remove( theHeader);
			if ( theFileTail != null)
				Chunks.Remove( theFileTail);
			
			return ( false);
		}

		/// <summary>
		/// static convinience method that creates a checksum chunk from a crc32 value
		/// </summary>
		/// <param name="crc">the value to be stored in the chunk</param>
		/// <returns>an initialized crc validation chunk with the crc value as data</returns>
		public static FileChunk CreateFileTail( uint crc)
		{
			FileChunk retVal = null;

			try
			{
				retVal = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_FILETAIL);
				retVal.OpenWrite().Write( crc);
				retVal.Close();

				return ( retVal);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, A.PC.L(15079), ex, LoggingType.ExceptionCaught);

				if ( retVal != null)
				{
					retVal.Close();
					retVal.Dispose();
				}
			}

			return ( null);
		}

		/// <summary>
		/// encode a chunk list into a container chunk
		/// </summary>
		/// <param name="chunks">the chunks to be encoded</param>
		/// <returns>null if an error occured, a complete container chunk otherwise</returns>
		public static FileChunk EncodeContainerChunk( FileChunkList chunks)
		{
			FileChunk cc = null;

			// encode all chunks as the chunk data for the container into a memory stream
			System.IO.MemoryStream ms = new System.IO.MemoryStream();
			System.IO.BinaryWriter bw = new System.IO.BinaryWriter( ms, System.Text.Encoding.Default);
			
			foreach ( FileChunk sub in chunks)
			{
				if ( sub.Write( bw) == false)
				{
					bw.Close();
					ms.Close();
					ms.Dispose();
					return ( cc);
				}
			}

			try
			{
				byte[] buffer = ms.ToArray();
				ms.Close();
				
				// and compress the data as new chunk data for the container
				System.IO.MemoryStream msOut = new System.IO.MemoryStream();
				System.IO.Stream zipStream = new ICSharpCode.SharpZipLib.BZip2.BZip2OutputStream( msOut);
				zipStream.Write( buffer, 0, buffer.Length);
				zipStream.Close();
				
				byte[] compressedData = msOut.ToArray();
				msOut.Close();
				
				cc = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_CONTAINER, compressedData);
				compressedData = null;
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, "", ex, LoggingType.ExceptionCaught);
			}

			return ( cc);
		}

		/// <summary>
		/// decodes a container chunk into all its contained chunks
		/// </summary>
		/// <param name="chunk">the chunk to be decoded</param>
		/// <returns>a list of all contained chunks</returns>
		public static FileChunkList DecodeContainerChunk( FileChunk chunk)
		{
			System.IO.MemoryStream ms = new System.IO.MemoryStream( chunk.ChunkData);
			ICSharpCode.SharpZipLib.BZip2.BZip2InputStream zipStream = new ICSharpCode.SharpZipLib.BZip2.BZip2InputStream( ms);
			
			int size;
			System.IO.MemoryStream msOut = new System.IO.MemoryStream();
			byte[] writeData = new byte[4096];
			
			do
			{
				size = zipStream.Read( writeData, 0, writeData.Length);
				msOut.Write( writeData, 0, size);
			}
			while ( size > 0);
			zipStream.Close();
			ms.Close();
			System.IO.BinaryReader br = new System.IO.BinaryReader( msOut, System.Text.Encoding.Default);
			
			FileChunkList chunks = new FileChunkList();
			
			long result = msOut.Seek( 0, System.IO.SeekOrigin.Begin);
			while ( br.BaseStream.Position < br.BaseStream.Length)
			{
				FileChunk fc = new FileChunk();
				if ( fc.Read( br) == false)
					throw ( new BaseFileLoadException());
				int addResult = chunks.Add( fc);
			}
			
			return ( chunks);
		}

		/// <summary>
		/// convinience method to create a preview chunk out of a bitmap and a logical name
		/// </summary>
		/// <param name="bmp">the bitmap to store as a preview</param>
		/// <param name="logicalName">the logical name of the file</param>
		/// <returns>a preview chunk, or null if an error occured</returns>
		public static FileChunk CreatePreviewChunk( System.Drawing.Bitmap bmp, string logicalName)
		{
			System.Collections.Generic.Dictionary<int, string> newLogicalNames = new System.Collections.Generic.Dictionary<int, string>();
			newLogicalNames.Add( Brivelin.PrilaZo.Globalization.Dictionary.CurrentCultureLCID, logicalName);
			
			return ( CreatePreviewChunk( bmp, newLogicalNames));
		}

		/// <summary>
		/// convinience method to create a preview chunk out of a bitmap and a logical name, overriding an existing file with the new information
		/// </summary>
		/// <param name="bmp">the bitmap to store as a preview</param>
		/// <param name="logicalName">the logical name of the file</param>
		/// <param name="fileName">the fileName of the file that this chunk should be contained in</param>
		/// <returns>a preview chunk, or null if an error occured</returns>
		public static FileChunk CreatePreviewChunk( System.Drawing.Bitmap bmp, string logicalName, string fileName)
		{
			BrivelinFile cf = new BrivelinFile();
			System.Collections.Generic.Dictionary<int, string> realLogicalNames = new System.Collections.Generic.Dictionary<int, string>();
			
			if ( System.IO.File.Exists( fileName))
			{
				if ( cf.Read( fileName))
				{
					foreach ( FileChunk fc in cf.Chunks)
					{
						if ( fc.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW)
						{
							System.Drawing.Bitmap bmpRead = DecodePreviewChunk( fc, realLogicalNames);
							if ( bmpRead != null)
								bmpRead.Dispose();
						}
					}
					
					// remove the old information to override it, very important...
					bool removeResult = realLogicalNames.Remove( System.Windows.Forms.Application.CurrentCulture.LCID);
				}
			}

			cf.Dispose();

			realLogicalNames.Add( System.Windows.Forms.Application.CurrentCulture.LCID, logicalName);
			
			return ( CreatePreviewChunk( bmp, realLogicalNames));
		}

		/// <summary>
		/// convinience method to create a preview chunk out of a bitmap and a collection of logical names, overriding an existing file with the new information
		/// </summary>
		/// <param name="bmp">the bitmap to store as a preview</param>
		/// <param name="logicalNames">the logical names to store with the bitmap</param>
		/// <returns>a preview chunk, or null if an error occured</returns>
		public static FileChunk CreatePreviewChunk( System.Drawing.Bitmap bmp, System.Collections.Generic.Dictionary<int, string> logicalNames)
		{
			FileChunk	retVal = null;
			
			try
			{
				retVal = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW);
				System.IO.BinaryWriter theWriter = retVal.OpenWrite();

				// we'll always write the preview in 32bit ARGB
				theWriter.Write( (ushort)bmp.Width);
				theWriter.Write( (ushort)bmp.Height);
				theWriter.Write( (byte)32);

				// the logical name for the current culture
				string fileName;
				if ( logicalNames != null)
				{
					if ( logicalNames.TryGetValue( System.Windows.Forms.Application.CurrentCulture.LCID, out fileName))
					{
						if ( string.IsNullOrEmpty( fileName))
						{
							// the entry is null, just handle it as if we didn't have anything
							theWriter.Write( (byte)0);
						}
						else
						{
							// we have entry that's not null or empty
							theWriter.Write( (byte)1);
							theWriter.Write( fileName);
						}
					}
					else
					{
						// no entry for the current user
						theWriter.Write( (byte)0);
					}
				}
				else
				{
					// no entries at all
					theWriter.Write( (byte)0);
				}

				// the format tag of the image data
				theWriter.Write( (byte)112);
				theWriter.Write( (byte)110);
				theWriter.Write( (byte)103);
				theWriter.Write( (byte)32);

				System.IO.MemoryStream ms = new System.IO.MemoryStream();
				bmp.Save( ms, System.Drawing.Imaging.ImageFormat.Png);
				theWriter.Write( ms.GetBuffer(), 0, (int)ms.Length);

				// remember where the image data ends, the culture names follow right after it
				long previewDataEndOffset = theWriter.BaseStream.Position;

				// write the other languages stuff
				if ( logicalNames != null)
				{
					theWriter.Write( logicalNames.Count);
					foreach ( System.Collections.Generic.KeyValuePair<int, string> pair in logicalNames)
					{
						theWriter.Write( pair.Key);
						theWriter.Write( pair.Value);
					}
				}

				// trailer: 4 byte magic identifier and 4 byte offset of the culture names
				
				// magic identifier
				theWriter.Write( 2952723150u);

				// offset of the culture names
				theWriter.Write( (uint)previewDataEndOffset);

				retVal.Close();
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, A.PC.L(15120), ex, LoggingType.ExceptionCaught);

				if ( retVal != null)
				{
					retVal.Close();
					retVal.Dispose();
				}

				return ( null);
			}

			return ( retVal);
		}

		/// <summary>
		/// convinience method that decodes a previewChunk
		/// </summary>
		/// <param name="theChunk">the chunk to be decoded</param>
		/// <param name="logicalName">the logical name available for the current user</param>
		/// <returns>a bitmap, if all went well, otherwise null</returns>
		public static System.Drawing.Bitmap DecodePreviewChunk( FileChunk theChunk, out string logicalName)
		{
			return ( DecodePreviewChunk( theChunk, null, out logicalName));
		}

		/// <summary>
		/// convinience method that decodes a previewChunk
		/// </summary>
		/// <param name="theChunk">the chunk to be decoded</param>
		/// <param name="logicalNames">the logical names available for this file</param>
		/// <returns>a bitmap, if all went well, otherwise null</returns>
		public static System.Drawing.Bitmap DecodePreviewChunk( FileChunk theChunk, System.Collections.Generic.Dictionary<int, string> logicalNames)
		{
			string logicalName;
			return ( DecodePreviewChunk( theChunk, logicalNames, out logicalName));
		}

		/// <summary>
		/// convinience method that decodes a previewChunk
		/// </summary>
		/// <param name="theChunk">the chunk to be decoded</param>
		/// <param name="logicalNames">the logical names available for this file</param>
		/// <param name="logicalName">was the logicalName contained in the chunk, null if not available for the current culture, or the chunk format wasn't correct</param>
		/// <returns>a bitmap, if all went well, otherwise null</returns>
		public static System.Drawing.Bitmap DecodePreviewChunk( FileChunk theChunk, System.Collections.Generic.Dictionary<int, string> logicalNames, out string logicalName)
		{
			logicalName = null;
			
			System.IO.BinaryReader br = theChunk.OpenRead();

			try
			{
				int startPos = (int)br.BaseStream.Position;

				ushort sizex = br.ReadUInt16();
				ushort sizey = br.ReadUInt16();
				byte bitsPerPixel = br.ReadByte();
				
				if ( br.ReadByte() == 1)
				{
					logicalName = br.ReadString();
				}
				br.ReadByte();
				br.ReadByte();
				byte unknown1 = br.ReadByte();
				byte unknown2 = br.ReadByte();
				
				long iconDataStartOffset = br.BaseStream.Position;
				
				int vistaIconDataSize = theChunk.ChunkData.Length - ((int)br.BaseStream.Position - startPos);
				System.IO.MemoryStream vistaIconStream = new System.IO.MemoryStream( br.ReadBytes( vistaIconDataSize));
				
				System.Drawing.Bitmap iconData;
				using ( System.Drawing.Bitmap streamBitmap = new System.Drawing.Bitmap( vistaIconStream))
					iconData = new System.Drawing.Bitmap( streamBitmap);

				// read the trailer
				uint newFileIdentifier;
				uint vistaIconDataEndOffset;

				br.BaseStream.Seek( startPos + theChunk.ChunkData.Length - (sizeof(uint)+sizeof(uint)), System.IO.SeekOrigin.Begin);
				newFileIdentifier = br.ReadUInt32();
				vistaIconDataEndOffset = br.ReadUInt32();

				if ( newFileIdentifier == 2952723150u)
				{
					// we have the new data, so jump there, read the rest of the preview chunk, the logical name was already read above
					br.BaseStream.Seek( startPos + vistaIconDataEndOffset, System.IO.SeekOrigin.Begin);

					if ( logicalNames == null)
						logicalNames = new System.Collections.Generic.Dictionary<int, string>();

					int count = br.ReadInt32();
					for ( int i = 0; i < count; ++i)
					{
						int	lcid = br.ReadInt32();
						string name = br.ReadString();
						
						logicalNames.Add( lcid, name);
					}
					
					// and extract the value for this user
					string newLogicalName;
					if ( logicalNames.TryGetValue( System.Windows.Forms.Application.CurrentCulture.LCID, out newLogicalName))
					{
						logicalName = newLogicalName;
					}
				}
				
				vistaIconStream.Close();
				theChunk.Close();

				return ( iconData);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, A.PC.L(15223), ex, LoggingType.ExceptionCaught);
				theChunk.Close();
			}

			return ( null);
		}

		/// <summary>
		/// convinience method to create a string chunk
		/// </summary>
		/// <param name="entryCultureLCID">the culture of the strings</param>
		/// <param name="entries">the entries themselves</param>
		/// <returns>a new string chunk or null if an error occured</returns>
		public static FileChunk CreateStringChunk( int entryCultureLCID, Brivelin.PrilaZo.Globalization.DictionaryEntryList entries)
		{
			FileChunk retVal = null;

			try
			{
				retVal = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_STRINGS);
				System.IO.BinaryWriter br = retVal.OpenWrite();

				br.Write( (uint)entryCultureLCID);
				int count = 0;
				foreach ( Brivelin.PrilaZo.Globalization.DictionaryEntry entry in entries)
				{
					if ( entry.EntryCultureLCID == entryCultureLCID)
						++count;
				}
				br.Write( (uint)count);
				foreach ( Brivelin.PrilaZo.Globalization.DictionaryEntry entry in entries)
				{
					if ( entry.EntryCultureLCID == entryCultureLCID)
					{
						br.Write( entry.EntryGuid.ToByteArray());
						br.Write( entry.EntryValue);
					}
				}

				retVal.Close();
				return ( retVal);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, A.PC.L(15357), ex, LoggingType.ExceptionCaught);

				if ( retVal != null)
				{
					retVal.Close();
					retVal.Dispose();
				}
			}

			return ( null);
		}

		/// <summary>
		/// decodes a string table from a chunk
		/// </summary>
		/// <param name="theChunk">the chunk to be decoded</param>
		/// <returns>a list of dictionary entries on success, an empty list otherwise</returns>
		public static Brivelin.PrilaZo.Globalization.DictionaryEntryList DecodeStringChunk( FileChunk theChunk)
		{
			System.IO.BinaryReader br = theChunk.OpenRead();
			Brivelin.PrilaZo.Globalization.DictionaryEntryList retVal = new Brivelin.PrilaZo.Globalization.DictionaryEntryList();

			try
			{
				int cultureLCID = (int) br.ReadUInt32();

				// should never be the case, but make sure
				int count = (int) br.ReadUInt32();
				if ( count > 0)
				{
					for ( int i = 0; i < count; ++i)
					{
						Brivelin.PrilaZo.Globalization.DictionaryEntry newEntry = new Brivelin.PrilaZo.Globalization.DictionaryEntry();

						newEntry.EntryCultureLCID = cultureLCID;
						newEntry.EntryGuid = new System.Guid( br.ReadBytes( 16));
						newEntry.EntryValue = br.ReadString();

						retVal.Add( newEntry);
					}
				}

				theChunk.Close();

				return ( retVal);
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, A.PC.L(15444), ex, LoggingType.ExceptionCaught);
				theChunk.Close();
			}

			return ( retVal);
		}

		/// <summary>
		/// will extract the preview and return that
		/// </summary>
		/// <param name="fileName">the filename of the file to get preview info from</param>
		/// <param name="logicalName">the logical name available for the current user</param>
		/// <returns>a (standard sized) bitmap or null if any error ocurred</returns>
		public static System.Drawing.Bitmap ExtractPreview( string fileName, out string logicalName)
		{
			logicalName = null;

			System.Drawing.Bitmap retVal = null;

			try
			{
				using ( System.IO.FileStream fs = new System.IO.FileStream( fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read))
				{
					System.IO.BinaryReader br = new System.IO.BinaryReader( fs, System.Text.Encoding.Default);

					FourCC chunkIdentifier = new FourCC();

					do
					{
						chunkIdentifier.Read( br);
						uint chunkLength = br.ReadUInt32();

						if ( chunkIdentifier == BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW)
						{
							// prepare a local variable to decode the preview on, never reading past the end of the file
							int previewLength = (int)System.Math.Min( (long)chunkLength, fs.Length - fs.Position);
							FileChunk previewChunk = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW, br.ReadBytes( previewLength));

							retVal = DecodePreviewChunk( previewChunk, out logicalName);
							if ( retVal != null)
							{
								// take the first preview that decodes
								break;
							}
							else
							{
								// skip the chunk crc and go on with the next chunk
								long newPosition = fs.Seek( 4, System.IO.SeekOrigin.Current);
							}
						}
						else
						{
							// skip the non preview stuff, where ever it is (usually at the top)
							long newPosition = fs.Seek( chunkLength + 4, System.IO.SeekOrigin.Current);
						}
					} while ( fs.Position < fs.Length);
				}
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, A.PC.L(15501), ex, LoggingType.ExceptionCaught);

				return ( null);
			}

			return ( retVal);
		}

		/// <summary>
		/// convinience overload for <see cref="ExtractPreview(String,out String)"/>
		/// </summary>
		public static System.Drawing.Bitmap ExtractPreview( string fileName)
		{
			string logicalName;
			return ( ExtractPreview( fileName, out logicalName));
		}

		/// <summary>
		/// extracts the header information out of a brivelin file
		/// </summary>
		/// <param name="fileName">the file to extract the header from</param>
		/// <returns>a BrivelinHeader, or null if the file could not be opened or not header information was present</returns>
		public static BrivelinHeader ExtractHeader( string fileName)
		{
			using ( ChunkedFile cf = new ChunkedFile())
			{
				if ( cf.Read( fileName) == false || cf.Chunks.Count < 2)
					return ( null);
				
				// the file signature needs to be correct
				FileChunk	fc = cf.Chunks[0];
				if ( fc == null || (IOManager.IsRegisteredSignature( fc.ChunkID) == false))
					return ( null);
				
				// at least two chunks, the first one is expected to be the header
				BrivelinHeader	retVal = new BrivelinHeader();
				if ( retVal.DecodeChunk( fc))
					return ( retVal);
				
				return ( null);
			}
		}

		/// <summary>
		/// tries to read a binary array containing the chunk data of the first found chunk identified by $chunkID
		/// </summary>
		/// <param name="fileName">the file who's chunk should be read</param>
		/// <param name="chunkID">an ID identifying the requested chunk</param>
		/// <returns>null if an error occured or the chunk was not found, the chunk data otherwise</returns>
		public static byte[] LoadChunkFromFile( string fileName, FourCC chunkID)
		{
			using ( ChunkedFile cf = new ChunkedFile())
			{
				if ( cf.Read( fileName) == false)
					return ( null);
				
				FileChunk requestedChunk = cf.LocateChunk( chunkID);
				if ( requestedChunk != null)
					return ( requestedChunk.ChunkData);
			}

			return ( null);
		}
		
		/// <summary>
		/// tries to add a chunk to the file, checkig first wheter such a chunk exists, adding it instead of overriding the existing one
		/// </summary>
		/// <param name="fileName">the file to add the chunk to </param>
		/// <param name="chunkID">the chunk id to identify the chunk by</param>
		/// <param name="chunkData">the data to store inside the chunk</param>
		/// <returns>true if the save operation was ssuccessful</returns>
		public static bool AddChunkToFile( string fileName, FourCC chunkID, byte[] chunkData)
		{
			using ( BrivelinFile cf = new BrivelinFile())
			{
				if ( cf.Read( fileName) == false)
					return ( false);

				FileChunk newChunk = new FileChunk( chunkID, chunkData);
				int tmp = cf.Chunks.Add( newChunk);

				return ( cf.Write( fileName));
			}
		}

		/// <summary>
		/// tries to remove a chunk from a Brivelin file
		/// </summary>
		/// <param name="fileName">the file to remove the chunk from</param>
		/// <param name="chunkID">the chunk ID identifying the chunk to be removed</param>
		/// <returns>true if the chunk was removed or did not exist anyway, falls if loading or saving the file failed</returns>
		public static bool RemoveChunkFromFile( string fileName, FourCC chunkID)
		{
			using ( BrivelinFile cf = new BrivelinFile())
			{
				if ( cf.Read( fileName) == false)
					return ( false);

				IFileChunkList foundChunks = cf.LocateChunks( chunkID);
				if ( foundChunks.Count == 0)
					return ( true);
			
				foreach ( FileChunk fc in foundChunks)
					cf.Chunks.Remove( fc);

				return ( cf.Write( fileName));
			}
		}

		/// <summary>
		/// tries to update a chunk in a file overriding all existing ones with chunkData
		/// </summary>
		/// <param name="fileName">the file that contains the chunk(s)</param>
		/// <param name="chunkID">the chunk type identifier</param>
		/// <param name="chunkData">the data to put inside the new chunk(s)</param>
		/// <returns>true if the chunk was created/updated and the file was written successfully</returns>
		public static bool ReplaceChunkInFile( string fileName, FourCC chunkID, byte[] chunkData)
		{
			using ( BrivelinFile cf = new BrivelinFile())
			{
				if ( cf.Read( fileName) == false)
					return ( false);

				IFileChunkList foundChunks = cf.LocateChunks( chunkID);
				if ( foundChunks.Count == 0)
					return ( true);
			
				foreach ( FileChunk fc in foundChunks)
					cf.Chunks.Remove( fc);

				FileChunk newChunk = new FileChunk( chunkID, chunkData);
				int returnValue = cf.Chunks.Add( newChunk);

				return ( cf.Write( fileName));
			}
		}

		/// <summary>
		/// static convinience method to create a preview info related to a supported file type
		/// </summary>
		/// <param name="file">the file to handle</param>
		/// <param name="fileType">the file type register for the file</param>
		/// <returns>null if anything goes wrong while generating the preview info, the PreviewInfo reference othterwise</returns>
		public static PreviewInfo CreatePreviewInfo( string file, CyFileType fileType)
		{
			return ( BrivelinFile.CreatePreviewInfo( file, IOManager.IORegistry[fileType]));
		}

		/// <summary>
		/// creates a preview info related to a file starting with the same signature as the passed supported file type
		/// </summary>
		/// <param name="file">the file</param>
		/// <param name="fileTypeRegister">the file type each file needs to be of</param>
		/// <returns>null if anything goes wrong while generating the preview info, the PreviewInfo reference othterwise</returns>
		public static PreviewInfo CreatePreviewInfo( string file, IORegister fileTypeRegister)
		{
			if ( System.IO.File.Exists( file) == false || fileTypeRegister == null)
				return ( null);

			// major version from the header
			byte smallPreviewValue = 0;

			// minor version from the header
			byte largePreviewValue = 0;

			System.Drawing.Bitmap largePreview = null;
			string realLogicalName = null;

			try
			{
				using ( System.IO.FileStream fs = new System.IO.FileStream( file, System.IO.FileMode.Open, System.IO.FileAccess.Read))
				{
					System.IO.BinaryReader br = new System.IO.BinaryReader( fs, System.Text.Encoding.Default);

					FourCC chunkIdentifier = new FourCC();
					chunkIdentifier.Read( br);
					if ( IOManager.IsRegisteredSignature( chunkIdentifier))
					{
						uint chunkLength = br.ReadUInt32();
						smallPreviewValue = br.ReadByte();
						largePreviewValue = br.ReadByte();

						// file length
						br.ReadUInt32();

						// manually skip the crc
						uint dataCRC = br.ReadUInt32();

						do
						{
							bool chunkIdentifierValid = chunkIdentifier.Read( br);
							chunkLength = br.ReadUInt32();

							if ( chunkIdentifier == BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW)
							{
								// prepare a local variable to decode the preview on, never reading past the end of the file
								int previewLength = (int)System.Math.Min( (long)chunkLength, fs.Length - fs.Position);
								FileChunk previewChunk = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW, br.ReadBytes( previewLength));

								largePreview = DecodePreviewChunk( previewChunk, out realLogicalName);
								if ( largePreview != null)
								{
									// take the first preview that decodes
									break;
								}
								else
								{
									// skip the chunk crc and go on with the next chunk
									long newPosition = fs.Seek( 4, System.IO.SeekOrigin.Current);
								}
							}
							else
							{
								// skip the non preview stuff, where ever it is (usually at the top)
								long newPosition = fs.Seek( chunkLength + 4, System.IO.SeekOrigin.Current);
							}
						} while ( fs.Position < fs.Length);
					}
				}
			}
			catch ( System.Exception ex)
			{
				Logging.Log( null, A.PC.L(15570), ex, LoggingType.ExceptionCaught);

				return ( null);
			}

			string previewInfo = string.Format( fileTypeRegister.FileDetailsFormat, smallPreviewValue, largePreviewValue);
			return ( new PreviewInfo( (string.IsNullOrEmpty( realLogicalName) == true) ? System.IO.Path.GetFileName( file) : realLogicalName, previewInfo, largePreview));
		}
	}
}
