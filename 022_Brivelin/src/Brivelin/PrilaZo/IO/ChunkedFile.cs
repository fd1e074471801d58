using System;
using System.IO;
using System.Text;


namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Holds the contents of an opened Brivelin file in a format that
    /// makes it easier to work with the files content.
    /// </summary>
    /// <remarks>
    /// Brivelin Object, Material and other files consists of "Chunk"s. 
    /// "Chunk" may be compared with the well known "Record" structure which 
    /// consists of "fields". The difference between "Chunk" and "Record" is that
    /// a "Chunk" could also have a chunk as a child (e.g. the main chunks
    /// contains child chunks) which may also have child chunks. This is used
    /// by Brivelin to represent nested structures.
    /// </remarks>
    public class ChunkedFile : IDisposable
    {
        #region Members

        /// <summary>
        /// Collection of chunks.
        /// </summary>
        private FileChunkList chunks = new FileChunkList();

        /// <summary>
        /// Will be set to true by Dispose(bool).
        /// </summary>
        private bool disposed = false;

        #endregion // Members
        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public ChunkedFile()
        {
        }

        #endregion // Constructors
        #region Methods

        #region IDisposable

        /// <summary>
		/// Called by Dispose().
		/// </summary>
        /// <param name="disposing">True if managed resources should be 
        /// released.</param>
		protected virtual void Dispose(bool disposing) 
		{
			// Check if dispose has already been called.
			if (!this.disposed) 
			{
				if (disposing) 
				{					
                    for (int i = 0; i < this.chunks.Count; i++)
                    {
                        FileChunk item = this.chunks[i];
                        this.chunks[i] = null;
                        item.Dispose();
                    }

					this.chunks.Clear();
                    this.chunks = null;
				}
			} 

			this.disposed = true;

			return;		
		}

		/// <summary>
		/// Perform resource management.
		/// </summary>
		/// <remarks>
		/// Do not make this method virtual.
		/// A derived class should not be able to override this method.
		/// </remarks>
		public void Dispose() 
		{
			// Dispose of all managed and unmanaged resources.
			Dispose(true);
		}

		#endregion IDisposable

        /// <summary>
        /// Reads as many chunks from the passed reader as possible.
        /// </summary>
        /// <param name="br">The reader to read from.</param>
        /// <returns>True if successful otherwise false.</returns>
        public virtual bool Read(BinaryReader br)
        {
            if (br == null || br.BaseStream == null)
                throw new BaseArgumentNullException(
                    Strings.strArgErrNull.FormatInvar(Strings.strReader));

            long peekSavePos = br.BaseStream.Position;

            // If there are not more than 12 bytes left we could not even find 
            //       a valid head chunk ID
            if ((br.BaseStream.Position + 12) >= br.BaseStream.Length)
                return false;

            // Remove any existing chunks
            this.chunks.Clear();

            // Read all chunks (exit if an exception is thrown)
            try
            {
                while (br.BaseStream.Position < br.BaseStream.Length)
                {
                    FileChunk chunk = new FileChunk();
                    if (!chunk.Read(br))
                    {
                        br.BaseStream.Position = peekSavePos;
                        return false;
                    }

                    this.chunks.Add(chunk);

                    // Stop as soon as we pass the end chunk 
                    //       (files may contain trailing data)
                    if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_FILETAIL)
                        break;
                }

                return true;
            }
            catch (Exception __exception)
            {
                Logging.Log(this, Strings.strUnexpectedReaderError,
                                  __exception, LoggingType.ExceptionCaught);

                br.BaseStream.Position = peekSavePos;
                return false;
            }
        }

        /// <summary>
        /// Reads as many chunks from the passed stream as possible.
        /// </summary>
        /// <param name="inStream">Stream to read from.</param>
        /// <returns>True if successful otherwise false.</returns>
        public bool Read(Stream inStream)
        {
            if (inStream == null)
                throw new BaseArgumentNullException(
                    Strings.strArgErrNull.FormatInvar(Strings.strInStream));

            // if there is no data - can't be a valid Brivelin file
            long peekSavePos = inStream.Position;
            if ((inStream.Position + 12) >= inStream.Length)
                return false;

            // Create reader from input stream, check result
            try
            {
                Encoding enc = System.Text.Encoding.Default;
                BinaryReader br = new BinaryReader(inStream, enc);

                if (!this.Read(br))
                {
                    inStream.Position = peekSavePos;
                    return false;
                }

                return true;
            }
            catch (Exception __exception)
            {
                Logging.Log(this, Strings.strUnexpectedOpenError,
                                  __exception, LoggingType.ExceptionCaught);

                inStream.Position = peekSavePos;
                return false;
            }
        }

        /// <summary>
        /// Reads the chunks from an existing file.
        /// </summary>
        /// <param name="fileName">Name of the file to read.</param>
        /// <returns>
        /// True if the file was read successfully, otherwise false.
        /// </returns>
        public virtual bool Read(string fileName)
        {
            if ((fileName == null) || (fileName.Length == 0))
                throw new BaseArgumentNullException(
                    Strings.strArgErrNull.FormatInvar(Strings.strFileName));

            // Open file and check result
            Stream inStream = null;
            
            try
            {
                if (!File.Exists(fileName))
                    return false;

                inStream = new FileStream(fileName, System.IO.FileMode.Open,
                    FileAccess.Read, FileShare.Read);

                bool result = this.Read(inStream);

				inStream.Close();

                return result;
            }
            catch (Exception __exception)
            {
                Logging.Log(this, Strings.strUnexpectedFileOpenError,
                                  __exception, LoggingType.ExceptionCaught);
				if (inStream != null)
					inStream.Close();

                return false;
            }
        }

        /// <summary>
        /// Writes the chunks to the specified writer.
        /// </summary>
        /// <param name="bw">The writer to write to.</param>
        /// <returns>True if successful otherwise false.</returns>
        public virtual bool Write(BinaryWriter bw)
        {
            // Check parameter
            if (bw == null || bw.BaseStream == null)
                throw new BaseArgumentNullException(
                    Strings.strArgErrNull.FormatInvar(Strings.strWriter));

            // Store peek position
            long peekSavePos = bw.BaseStream.Position;

            try
            {
                foreach (FileChunk chunk in this.chunks)
                {
                    if (!chunk.Write(bw))
                    {
                        bw.BaseStream.Position = peekSavePos;
                        return false;
                    }
                }

                return true;
            }
            catch (Exception __exception)
            {
                Logging.Log(this, Strings.strUnexpectedWriterError,
                                  __exception, LoggingType.ExceptionCaught);

                bw.BaseStream.Position = peekSavePos;
                return false;
            }
        }

        /// <summary>
        /// Saves the chunks to the mandatory specified stream.
        /// </summary>
        /// <param name="inStream">The stream to write the chunks to.</param>
        /// <returns>True if successful otherwise false.</returns>
        public bool Write(Stream inStream)
        {
            // Check parameters
            if (inStream == null)
                throw new BaseArgumentNullException(
                    Strings.strArgErrInvalidStreamNull);

            // Store peek position
            long peekSavePos = inStream.Position;

            // Save to stream and check result
            try
            {
                Encoding enc = System.Text.Encoding.Default;
                BinaryWriter bw
                    = new BinaryWriter(inStream, enc);

                if (!Write(bw))
                {
                    inStream.Position = peekSavePos;
                    return false;
                }

                return true;
            }
            catch (Exception __exception)
            {
                Logging.Log(this, Strings.strUnexpectedSaveError,
                                  __exception, LoggingType.ExceptionCaught);
                inStream.Position = peekSavePos;
                return false;
            }
        }

        /// <summary>
        /// Saves the chunks to a file identified by 
        /// the mandatory given fileName parameter.
        /// </summary>
        /// <param name="fileName">Name of the file to write the chunks to.
        /// </param>
        /// <returns>True if successful otherwise false.</returns>
        public virtual bool Write(string fileName)
        {
            // Check parameter
            if (fileName == null || fileName.Length == 0)
                throw new BaseArgumentNullException(
                    Strings.strArgErrNull.FormatInvar(Strings.strFileName));

            // Open file and check result
            Stream outStream = null;

            try
            {
                outStream = new FileStream(fileName, FileMode.Create);

                bool result = Write(outStream);

				outStream.Close();

				// Delete the file if the operation has failed
				if (!result)
					File.Delete(fileName);

                return result;
            }
            catch (Exception __exception)
            {
                Logging.Log(this, Strings.strUnexpectedFileSaveAsError,
                                  __exception, LoggingType.ExceptionCaught);

				if (outStream != null)
				{
					outStream.Close();
					File.Delete(fileName);
				}

				return false;
            }
        }

        /// <summary>
        /// Returns the first level chunk specified.
        /// </summary>
        /// <param name="chunkID">The chunk to search for</param>
        /// <returns>The chunk if found, otherwise null.</returns>
        public FileChunk LocateChunk(FourCC chunkID)
        {
            foreach (FileChunk chunk in this.chunks)
            {
                if (chunk.ChunkID == chunkID)
                {
                    return chunk;
				}
            }

            return null;
        }

        /// <summary>
        /// Returns all specified first level chunks.
        /// </summary>
        /// <param name="chunkID">The chunks to search for</param>
        /// <returns>The chunks found inside the list.</returns>
        public IFileChunkList LocateChunks(FourCC chunkID)
        {
            FileChunkList collection = new FileChunkList();

            foreach (FileChunk chunk in this.chunks)
            {
                if (chunk.ChunkID == chunkID)
                {
                    collection.Add(chunk);
				}
            }

            return collection;
        }

        #endregion // Methods

        #region Properties

        /// <summary>
		/// Direct access the file chunks collection.
		/// </summary>
		public IFileChunkList Chunks
		{
			get { return this.chunks; }
		}

		#endregion // Properties
    }
}
