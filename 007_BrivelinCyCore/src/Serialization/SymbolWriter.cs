namespace Brivelin.CyCore.Serialization
{
    using System;
    using System.IO;

    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.IO;
    using Brivelin.PrilaZo.Serialization;
    
    /// <summary>
    /// The Symbol writer.
    /// </summary>
    public class SymbolWriter : Writer
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="SymbolWriter"/> class.
        /// </summary>
        public SymbolWriter() : base(1)
        {
            // Registers the "cys" extension with a localized description, so ValidateFileExtension
            // and file dialogs see this writer's file type.
            this.SupportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("SymbolFileDescription"), "cys"));
        }

        #endregion

        #region Properties

        /// <summary>
        /// The summary text.
        /// </summary>
        public override string Name
        {
            get
            {
                // Fixed writer name that identifies this writer among other Writer
                // implementations.
                return "Symbol";
            }
        }

        /// <summary>
        /// Gets the the file version (high number).
        /// </summary>
        public int VersionHigh
        {
            get
            {
                // The header version is written as VersionHigh.VersionLow, currently 0.2. Custom
                // serializers receive both values through the serialization context, so changing
                // them changes how stored symbols are read back.
                return 0;
            }
        }

        /// <summary>
        /// Gets the the file version (low number).
        /// </summary>
        public int VersionLow
        {
            get
            {
                return 2;
            }
        }

        /// <summary>
        /// Gets the value that is exactly 4 bytes, which identify the file type.
        /// </summary>
        public FourCC Signature
        {
            get
            {
                // Written into the file header as the first identification of a symbol file.
                // Readers compare against this value, so it must stay in step with the loader.
                return BrivelinChunkIDs.CYG_CHUNK_ID_CYS_FILEHEAD;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Writes a symbol (custom shape entity) to a brivelin file (symbol file).
        /// </summary>
        /// <param name="symbol">Symbol to write.</param>
        /// <param name="fileName">Path of the file to write to.</param>
        /// <returns>True on success, otherwise false.</returns>
        public virtual bool Write(PersistentSymbol symbol, string fileName)
        {
            // Convenience overload: writes the file without a preview chunk.
            return Write(symbol, fileName, null);
        }

        /// <summary>
        /// Writes a symbol (custom shape entity) to a brivelin file (symbol file).
        /// </summary>
        /// <param name="symbol">Symbol to write.</param>
        /// <param name="fileName">Path of the file to write to.</param>
        /// <param name="previewImage">An optional preview image.</param>
        /// <returns>True on succes, otherwise false.</returns>
        /// <remarks>If a preview image is given it will be added to the file.</remarks>
        public virtual bool Write(PersistentSymbol symbol, string fileName,
            System.Drawing.Image previewImage)
        {
            // A null symbol is a programming error and throws. A missing file name only returns
            // false.
            if (symbol == null)
            {
                throw new BaseArgumentNullException("symbol");
            }

            // An empty or null path is treated as a normal failure, so callers get false instead
            // of an exception.
            if (fileName == null || fileName == String.Empty)
            {
                return false;
            }

            // Runs before the stream is opened, so the file on disk always carries the registered
            // extension, even when the caller passed another one.
            fileName = ValidateFileExtension(fileName);

            Stream outStream = null;
            
            try
            {
                // FileMode.Create truncates an existing file. A failed write therefore destroys
                // the previous contents, and the file is then deleted below.
                outStream = new FileStream(fileName, FileMode.Create);

                // The stream overload catches its own exceptions and reports failure as false.
                // Both the false path and the catch path below must clean up.
                bool result = Write(symbol, outStream, previewImage);
                
                // The stream must be closed before File.Delete, or the delete can fail because the
                // handle is still open.
                outStream.Close();

                // Deletes the partial file so that a failed write never leaves a truncated symbol
                // file behind.
                if (result == false)
                {
                    // remove the file
                    if (File.Exists(fileName))
                    {
                        File.Delete(fileName);
                    }
                }

                return result;
            }
            catch (Exception ex)
            {
                // Any I/O or serialization exception is logged and turned into false. This
                // overload never rethrows after the argument checks.
                Logging.Log(this, "ExceptionCaughtLogPattern", ex.ToString(), LoggingType.Error);
                
                // The stream may be null if the FileStream constructor itself threw.
                if (outStream != null)
                {
                    outStream.Close();
                }

                // remove the possibly written file
                if (File.Exists(fileName))
                {
                    // Removes whatever was written before the failure. If the path already
                    // existed, the old file is gone too, because FileMode.Create truncated it.
                    File.Delete(fileName);
                }

                return false;
            }
        }

        /// <summary>
        /// Writes a symbol (custom shape entity) to a file stream (symbol file).
        /// </summary>
        /// <param name="symbol">Symbol to write.</param>
        /// <param name="outStream">The stream to write to.</param>
        /// <param name="previewImage">An optional preview image.</param>
        /// <returns>True, if everything is ok. Otherwise false.</returns>
        public virtual bool Write(PersistentSymbol symbol, Stream outStream,
            System.Drawing.Image previewImage)
        {
            // All failures, including the deliberate throws below, end in the catch and come back
            // as false. The caller owns outStream and has to close it.
            try
            {
                // The using block disposes the file container and its chunks, whether the write
                // succeeds or throws.
                using (BrivelinFile cygFile = new BrivelinFile())
                {
                    // The header must be filled in before the context is set up, because the
                    // context copies the version from the header.
                    cygFile.Header.Signature = this.Signature;
                    cygFile.Header.VersionHigh = this.VersionHigh;
                    cygFile.Header.VersionLow = this.VersionLow;

                    FileChunk chunk;
                    // The shared default formatter's context is used. Its writer and version
                    // fields are global state and stay set after this call.
                    Brivelin.PrilaZo.Serialization.SerializationContext formatterContext =
                        Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Context.Context
                        as Brivelin.PrilaZo.Serialization.SerializationContext;

                    // If the formatter context is of another type, serialization still runs, but
                    // custom serializers see no version information.
                    if (formatterContext != null)
                    {
                        // Setup some further information for custom serializers.
                        // These values can be directly used by custom serializers
                        // in ISerializable constructors for managing multiple format versions.
                        formatterContext.CurrentLoader = null;
                        // Clearing the loader and setting the writer lets ISerializable code tell
                        // writing apart from loading.
                        formatterContext.CurrentWriter = this;
                        formatterContext.FileVersionHigh = cygFile.Header.VersionHigh;
                        formatterContext.FileVersionLow = cygFile.Header.VersionLow;
                    }

                    // Create symbol chunk
                    chunk = CreateSymbolChunk(symbol);
                    // CreateSymbolChunk returns null on any serialization error. Throwing here
                    // sends control to the catch, which returns false.
                    if (chunk == null)
                    {
                        throw new BaseNullReferenceException(
                            "Unable to create symbol chunk!");
                    }

                    // The symbol chunk is added first, so it always comes before an optional
                    // preview chunk in the file.
                    int chunkID = cygFile.Chunks.Add(chunk);

                    if (previewImage != null)
                    {
                        // Only Bitmap previews are accepted. Any other Image subtype makes the
                        // whole write fail, not just the preview.
                        System.Drawing.Bitmap img = previewImage as System.Drawing.Bitmap;

                        if (img == null)
                        {
                            throw new BaseNullReferenceException(
                                "Failed to cast the preview image to a Bitmap");
                        }
                        else
                        {
                            // If the preview chunk cannot be created, it is left out silently and
                            // the symbol is still written.
                            chunk = BrivelinFile.CreatePreviewChunk(img, "");
                            if (chunk != null)
                            {
                                int imgChunkID = cygFile.Chunks.Add(chunk);
                            }
                        }
                    }

                    // write the file
                    cygFile.Write(outStream);
                }

                // Reached only after cygFile.Write completes without an exception.
                return true;
            }
            catch (Exception e)
            {
                Logging.Log(this, "ExceptionCaughtLogPattern", e.ToString(), LoggingType.Error);

                return false;
            }
        }

        /// <summary>
        /// Writes a symbol (custom shape entity) to a file stream (symbol file).
        /// </summary>
        /// <param name="symbol">Symbol to write.</param>
        /// <param name="outStream">The stream to write to.</param>
        /// <returns>True, if everything is ok. Otherwise false.</returns>
        public virtual bool Write(PersistentSymbol symbol, Stream outStream)
        {
            // Convenience overload for stream targets without a preview image.
            return Write(symbol, outStream, null);
        }

        /// <summary>
        /// Creates a <see cref="FileChunk"/> out of a <see cref="PersistentSymbol"/>.
        /// </summary>
        /// <param name="symbol">Symbol to be written.</param>
        /// <returns>A <see cref="FileChunk"/> object.</returns>
        public static FileChunk CreateSymbolChunk(PersistentSymbol symbol)
        {
            // Throws for null. All later failures are logged and reported as a null return
            // instead.
            if (symbol == null)
            {
                throw new BaseArgumentNullException("symbol");
            }

            FileChunk chunk = null;

            try
            {
                // The chunk is tagged with the symbol chunk ID, which a loader uses to find the
                // symbol data.
                chunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_SYMBOL);
                // Payload layout: a fixed 32-bit marker, then the Int32 byte length, then the
                // serialized bytes. A reader must consume the fields in the same order.
                BinaryWriter writer = chunk.OpenWrite();
                MemoryStream streamBuffer = new MemoryStream();

                // Serialize it ...
                Util.DefaultFormatter.Serialize(streamBuffer, symbol);

                // The constant is written as a UInt32 marker in front of the length. Changing it
                // breaks reading of files written with the current value.
                writer.Write(4207868622u);
                // The length is taken before GetBuffer, because GetBuffer returns the whole
                // internal array, which can be longer than the data. For example, 300 bytes of
                // data may sit in a 512-byte buffer.
                writer.Write((Int32)streamBuffer.Length);
                // Only the first Length bytes are copied, which drops the unused tail of the
                // MemoryStream buffer.
                writer.Write(streamBuffer.GetBuffer(), 0, (int)streamBuffer.Length);

                streamBuffer.Close();
                // Closing the chunk finishes its write stream before the chunk is handed to the
                // file container.
                chunk.Close();
                
                return chunk;
            }
            catch (Exception e)
            {
                // No instance is available in a static method, so null is passed as the logging
                // source.
                Logging.Log(null, "ExceptionCaughtClassMethodMessagePattern", e.ToString(), LoggingType.Error);

                if (chunk != null)
                {
                    // A half-written chunk is closed and disposed here, so callers never receive a
                    // partially filled chunk.
                    chunk.Close();
                    chunk.Dispose();
                    chunk = null;
                }

                return null;
            }
        }

        #endregion
    }
}
