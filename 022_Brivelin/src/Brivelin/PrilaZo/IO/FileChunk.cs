namespace Brivelin.PrilaZo.IO
{
    #region Using Directives

    using System;
    using System.IO;
    using System.Text;
    using Brivelin.PrilaZo.Globalization;

    #endregion

    /// <summary>
    /// Implements a file chunk.
    /// </summary>
    public class FileChunk : IDisposable, ICloneable
    {
        #region Member Variables

        /// <summary>
        /// The chunk ID of this instance, which must be unique to an owning entity
        /// in order for the correct chunk read operation to be performed on the chunk.
        /// </summary>
        private FourCC _ChunkID;

        /// <summary>
        /// The chunk data.
        /// </summary>
        private Byte[] _ChunkData;

        /// <summary>
        /// The cyclic redundancy check value.
        /// </summary>
        private UInt32 _CheckSum = UInt32.MaxValue;

        /// <summary>
        /// A memory stream used to write data to the chunk's memory buffer.
        /// </summary>
        private MemoryStream _MemStream = null;

        /// <summary>
        /// A boolean value indicating whether or not to freeze the chunk data after
        /// the memory stream has been closed.
        /// </summary>
        private bool _Writable = false;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructs an empty FileChunk object with a new chunk ID.
        /// </summary>
        public FileChunk()
        {
            this._ChunkData = null;
            this._ChunkID = new FourCC();
            this._CheckSum = UInt32.MaxValue;
            this._MemStream = null;
        }

        /// <summary>
        /// Constructs an empty FileChunk object with the given chunk ID.
        /// </summary>
        /// <param name="chunkID">The chunk ID for this instance.</param>
        public FileChunk(FourCC chunkID)
        {
            this._ChunkData = null;
            this._CheckSum = UInt32.MaxValue;
            this._MemStream = null;
            this._ChunkID = chunkID;
        }

        /// <summary>
        /// Constructs a FileChunk object with known or assigned length.
        /// </summary>
        /// <param name="chunkID">The chunk ID for this instance.</param>
        /// <param name="chunkLength">The length of the chunk.</param>
        public FileChunk(FourCC chunkID, UInt32 chunkLength)
        {
            this._ChunkData = null;
            this._CheckSum = UInt32.MaxValue;
            this._MemStream = null;
            this._ChunkID = chunkID;

            if (chunkLength > 0)
                this._ChunkData = new Byte[(int)chunkLength];
        }

        /// <summary>
        /// Constructs a FileChunk object with a known array of data.
        /// </summary>
        /// <param name="chunkID">The chunk ID for this instance.</param>
        /// <param name="chunkData">An array of data for the chunk.</param>
        public FileChunk(FourCC chunkID, Byte[] chunkData)
        {
            if (chunkData == null)
                throw new BaseArgumentNullException(16845.L());

            this._CheckSum = UInt32.MaxValue;
            this._MemStream = null;
            this._ChunkID = chunkID;
            this._ChunkData = new Byte[chunkData.Length];
            chunkData.CopyTo(this._ChunkData, 0);
        }

        #endregion

        #region Properties
        
        /// <summary>
        /// Gets or sets the chunk ID of this file chunk.
        /// </summary>
        public FourCC ChunkID
        {
            get { return this._ChunkID; }
            set { this._ChunkID = value; }
        }

        /// <summary>
        /// Gets or sets the data being used to store this file chunk.
        /// </summary>
        public Byte[] ChunkData
        {
            get
            {
                this._CheckSum = UInt32.MaxValue;
                return this._ChunkData;
            }
            set
            {
                if (this._ChunkData == value)
                    return;

                if (this._MemStream != null)
                    throw new BaseInvalidOperationException(15913.L());

                if (value == null)
                    this._ChunkData = null;
                else if (this._ChunkData != null && this._ChunkData.Length == value.Length)
                    value.CopyTo(this._ChunkData, 0);
                else
                {
                    this._ChunkData = new Byte[value.Length];
                    value.CopyTo(this._ChunkData, 0);
                }

                this._CheckSum = UInt32.MaxValue;
            }
        }

        /// <summary>
        /// Gets the cyclic redundancy check value.
        /// </summary>
        public UInt32 CheckSum
        {
            get
            {
                if (this._CheckSum == UInt32.MaxValue)
                    Calculate();

                return this._CheckSum;
            }
        }

        #endregion

        #region Destructor and Dispose Methods

        /// <summary>
        /// Finalizes a FileChunk object.
        /// </summary>
        ~FileChunk()
        {
            Dispose(false);
        }

        /// <summary>
        /// Internal function to cleanup managed and unmanaged resources,
        /// optionally releasing managed resources only.
        /// </summary>
        /// <param name="disposing">
        /// Boolean value indicating whether or not to release all allocated resources.
        /// </param>
        private void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this._MemStream != null)
                    this._MemStream.Close();
                
                this._MemStream = null;
                this._ChunkData = null;
                this._ChunkID   = null;
                this._CheckSum  = UInt32.MaxValue;
            }
        }

        /// <summary>
        /// Disposes this instance.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
			GC.SuppressFinalize(this);
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Clones this file chunk to a new one.
        /// </summary>
        /// <returns>A copy of this instance.</returns>
        public virtual Object Clone()
        {
            if (this._ChunkData == null)
                return new FileChunk(this._ChunkID);

            return new FileChunk(this._ChunkID, this._ChunkData);
        }

        #endregion

        #region FileChunk Functions

        /// <summary>
        /// Reads this instance from the indicated binary reader.
        /// </summary>
        /// <param name="br">
        /// A <see cref="BinaryReader"/> instance that will be used to read data for this instance.
        /// </param>
        /// <returns>True if the chunk was read and its checksum matched; otherwise, false.</returns>
        public bool Read(BinaryReader br)
        {
            if (br == null || br.BaseStream == null)
                throw new BaseArgumentNullException(16018.L());

            if (this._MemStream != null)
                throw new BaseInvalidOperationException(16095.L());

            Int64 startPosition = br.BaseStream.Position;

            if (startPosition + 12 > br.BaseStream.Length)
                return false; // False as there is no more room in the stream to read.

            try
            {
                UInt32 chunkID   = br.ReadUInt32();
                UInt32 chunkSize = br.ReadUInt32();

                if (startPosition + chunkSize + 12 > br.BaseStream.Length)
                {
                    br.BaseStream.Position = startPosition;
                    return false; // False as the file size should allow for more data...
                }

                Byte[] chunkData = chunkSize > 0 ? br.ReadBytes((int)chunkSize) : null;
                UInt32 checkSum  = br.ReadUInt32();
                
                if (Crc32.Encode(chunkData, chunkSize) != checkSum)
                {
                    br.BaseStream.Position = startPosition;
                    return false; // This is because the checksum check failed for some reason.
                }

                this._ChunkID.CodeValue = chunkID;
                this._ChunkData = chunkData;
                this._CheckSum  = checkSum;

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, 13959.L(), ex, LoggingType.ExceptionCaught);
                br.BaseStream.Position = startPosition;
                return false;
            }
        }

        /// <summary>
        /// Reads this chunk from the indicated stream.
        /// </summary>
        /// <param name="inStream">The stream to read the chunk from.</param>
        /// <returns>True if the chunk was read and its checksum matched; otherwise, false.</returns>
        public bool Read(Stream inStream)
        {
            if (inStream == null)
                throw new BaseArgumentNullException(16194.L());

            if (this._MemStream != null)
                throw new BaseInvalidOperationException(16095.L());

            Encoding enc = Encoding.Default;
            BinaryReader br = new BinaryReader(inStream, enc);

            return Read(br);
        }

        /// <summary>
        /// Writes this chunk to the indicated binary writer.
        /// </summary>
        /// <param name="bw">
        /// A <see cref="BinaryWriter"/> instance that will be used to write data for this instance.
        /// </param>
        /// <returns>
        /// True if no exception was thrown during the writing of this chunk,
        /// false if an exception occurred.
        /// </returns>
        public bool Write(BinaryWriter bw)
        {
            if (bw == null || bw.BaseStream == null)
                throw new BaseArgumentNullException(16283.L());

            if (this._MemStream != null)
                throw new BaseInvalidOperationException(16362.L());

            Int64 startPosition = bw.BaseStream.Position;

            try
            {
                bool success = this._ChunkID.Write(bw);

                if (this._ChunkData == null)
                    bw.Write((UInt32)0);
                else
                    bw.Write((UInt32)this._ChunkData.Length);

                if (this._ChunkData != null && this._ChunkData.Length > 0)
                    bw.Write(this._ChunkData);

                bw.Write(this.CheckSum);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, 14315.L(), ex, LoggingType.ExceptionCaught);
                bw.BaseStream.Position = startPosition;
                return false;
            }
        }

        /// <summary>
        /// Writes this chunk to the indicated stream.
        /// </summary>
        /// <param name="inStream">The stream to write the chunk to.</param>
        /// <returns>True if the chunk was written; otherwise, false.</returns>
        public bool Write(Stream inStream)
        {
            if (inStream == null)
                throw new BaseArgumentNullException(16463.L());

            if (this._MemStream != null)
                throw new BaseInvalidOperationException(16362.L());

            Encoding enc = Encoding.Default;
            BinaryWriter bw = new BinaryWriter(inStream, enc);

            return Write(bw);
        }


        /// <summary>
        /// Opens a memory stream over the chunk data.
        /// </summary>
        /// <param name="writable">Whether the stream may be written to.</param>
        /// <returns>The opened stream.</returns>
        public Stream Open(bool writable)
        {
            if (this._MemStream != null)
                throw new BaseInvalidOperationException(16554.L());

            if (this._ChunkData != null)
                this._MemStream = new MemoryStream(this._ChunkData, 0, this._ChunkData.Length, writable, writable);
            else
                this._MemStream = new MemoryStream();

            this._Writable = writable;

            return this._MemStream;
        }

        /// <summary>
        /// Opens a binary reader over the chunk data using the given encoding.
        /// </summary>
        /// <param name="enc">The encoding to use.</param>
        /// <returns>A binary reader over the chunk data.</returns>
        public BinaryReader OpenRead(Encoding enc)
        {
            if (this._MemStream != null)
                throw new BaseInvalidOperationException(16645.L());

            return new BinaryReader(Open(false), enc);
        }

        /// <summary>
        /// Opens a binary reader over the chunk data using the default encoding.
        /// </summary>
        /// <returns>A binary reader over the chunk data.</returns>
        public BinaryReader OpenRead()
        {
            return OpenRead(Encoding.Default);
        }

        /// <summary>
        /// Opens a binary writer over the chunk data using the given encoding.
        /// </summary>
        /// <param name="enc">The encoding to use.</param>
        /// <returns>A binary writer over the chunk data.</returns>
        public BinaryWriter OpenWrite(Encoding enc)
        {
            if (this._MemStream != null)
                throw new BaseInvalidOperationException(16744.L());

            return new BinaryWriter(Open(true), enc);
        }

        /// <summary>
        /// Opens a binary writer over the chunk data using the default encoding.
        /// </summary>
        /// <returns>A binary writer over the chunk data.</returns>
        public BinaryWriter OpenWrite()
        {
            return OpenWrite(Encoding.Default);
        }

        /// <summary>
        /// Closes the open memory stream and, if it was writable, stores its contents as the chunk data.
        /// </summary>
        public void Close()
        {
            if (this._MemStream == null)
                return;

            Int64 length = this._MemStream.Length;
            this._MemStream.Close();

            if (this._Writable)
            {
                Byte[] buffer = this._MemStream.GetBuffer();
                
                if (buffer == null || length == 0)
                    this._ChunkData = null;
                else if (this._ChunkData != null && this._ChunkData.Length == length)
                    Array.Copy(buffer, 0, this._ChunkData, 0, length);
                else
                {
                    this._ChunkData = new Byte[length];
                    Array.Copy(buffer, 0, this._ChunkData, 0, length);
                }

                this._CheckSum = UInt32.MaxValue;
            }

            this._MemStream = null;
        }

        /// <summary>
        /// Calculates the checksum for this chunk and finally updates the CheckSum property.
        /// </summary>
        private void Calculate()
        {
            this._CheckSum = Crc32.Encode(this._ChunkData, this._ChunkData != null ? (UInt32)this._ChunkData.Length : 0);
        }

        #endregion
    }
}
