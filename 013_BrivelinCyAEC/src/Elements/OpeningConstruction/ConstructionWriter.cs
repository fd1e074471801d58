/*
 * Saves a Construction to a chunked file whose header carries a fixed signature and version. The
 * constructor registers a single file type and turns previews on by default at 64 by 64. Write
 * first tries to render a preview bitmap from the active view map, then serializes the
 * construction into its own chunk, adds the preview chunk if one was made, and writes the header
 * and chunks. Before serializing, the shared serialization context is set to this writer and the
 * header version. Most failures are logged and reported as false rather than thrown.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyCore;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
    ///<summary>Construction writer</summary>
    public class ConstructionWriter : Writer, IConstructionWriter
    {
        #region Private constants
        ///<summary>Default preview width</summary>
        private const int DefaultPreviewWidth = 64;

        ///<summary>Default preview height</summary>
        private const int DefaultPreviewHeight = 64;
        #endregion

        ///<summary>Constructor</summary>
        public ConstructionWriter()
            : base(1)
        {
            int id = SupportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString(Properties.Resources.IDS_CONSTRUCTION_REC), Const.StandardFileExtension));
            // Previews are on by default at 64 by 64; callers can change these option values
            // before calling Write.
            WriterOptions.AddDefaultPreviewProperties(true, DefaultPreviewWidth, DefaultPreviewHeight);
            WriterOptions.AddPreviewNameProperty("");
        }



        #region IWriter Members

        ///<summary>Id of this Brivelin element type</summary>
        public static FourCC CYG_CHUNK_ID_OPENINGCONSTRUCTION_FILEHEAD = new FourCC("C6AE");

        ///<summary>Writer name</summary>
        public override string Name
        {
            get { return "VelberixConstructionWriter"; }
        }
        #endregion

        #region IBrivelinWriter Members

        ///<summary>Id of this Brivelin element type</summary>
        public FourCC Signature
        {
            get
            {
                // Shares the file-head ID with ConstructionLoader, which reports the same
                // signature.
                return CYG_CHUNK_ID_OPENINGCONSTRUCTION_FILEHEAD;
            }
        }

        ///<summary>High part of this Brivelin element type version</summary>
        public int VersionHigh
        {
            get { return 0; }
        }

        ///<summary>Low part of this Brivelin element type version</summary>
        public int VersionLow
        {
            get { return 2; }
        }
        #endregion

        #region Public methods
        ///<summary>Save a construction to file</summary>
        ///<param name="construction">the construction to save</param>
        ///<param name="fileName">path of target file</param>
        ///<returns><c>true</c> in case of success</returns>
        public virtual bool Write(Construction construction, string fileName)
        {
            // A null construction is a programming error and throws, while a null or empty file
            // name just returns false.
            if (construction == null)
            {
                throw new BaseArgumentNullException(Properties.Resources.IDS_ERROR_INVALID_PARAM);
            }

            if (fileName == null || fileName == String.Empty)
            {
                return false;
            }

            // Open stream for writing.
            // Inkl. extension check and append
            string pSaveFileName = ValidateFileExtension(fileName);

            // Initialize drawing preview
            FileChunk previewChunk = null;
            // A preview is attempted only when the preview option is true and a view map is
            // active.
            IViewMap viewMap = Application.ActiveViewMap;
            if ((bool)WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewKey] && viewMap != null)
            {
                try
                {
                    // The image is cast with "as", so a non-Bitmap result gives null and the file
                    // is written without a preview.
                    System.Drawing.Bitmap previewImage = viewMap.GetImage((int)WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewWidthKey], (int)WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewHeightKey]) as System.Drawing.Bitmap;
                    if (previewImage != null)
                    {
                        // The chunk is built from the bitmap, so the bitmap can be disposed right
                        // after; any exception here is only logged, and saving continues without a
                        // preview.
                        previewChunk = BrivelinFile.CreatePreviewChunk(previewImage, (string)WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewNameKey], pSaveFileName);
                        previewImage.Dispose();
                    }
                }
                catch (System.Exception e)
                {
                    Logging.Log(this, Properties.Resources.IDS_ERR_PREVIEW_EXP, e.ToString(), LoggingType.Error);
                }
            }


            try
            {
                // FileMode.Create overwrites an existing file, so a later failure can leave the
                // target replaced by an incomplete file.
                using (System.IO.Stream file = new System.IO.FileStream(pSaveFileName, System.IO.FileMode.Create))
                // BrivelinFile object
                using (BrivelinFile hFile = new BrivelinFile())
                {
                    // set signature
                    hFile.Header.Signature = CYG_CHUNK_ID_OPENINGCONSTRUCTION_FILEHEAD;

                    // Versions
                    hFile.Header.VersionHigh = 0;
                    // ConstructionLoader copies these header values into the serialization context
                    // on load, where CheckFileVersion compares them with each object's minimum
                    // version.
                    hFile.Header.VersionLow = 1;

                    {
                        // The context belongs to the shared default formatter, so it must be set
                        // before save() runs. Objects serialized below can then tell that a writer
                        // is active and which file version is written. Clearing CurrentLoader
                        // keeps CheckFileVersion from reporting true while saving.
                        SerializationContext pContext = CyUtil.Serialization.Util.DefaultFormatter.Context.Context as SerializationContext;
                        if (pContext != null)
                        {
                            pContext.CurrentLoader = null;
                            pContext.CurrentWriter = this;
                            pContext.FileVersionHigh = hFile.Header.VersionHigh;
                            pContext.FileVersionLow = hFile.Header.VersionLow;
                        }
                    }

                    // save construction
                    FileChunk pChnk = save(construction);
                    // A failed serialization has already been logged in save(), so this only
                    // reports false.
                    if (pChnk == null)
                    {
                        return false;
                    }
                    hFile.Chunks.Add(pChnk);

                    // add preview
                    if (previewChunk != null)
                    {
                        // Chunk order does not matter to ConstructionLoader, which scans every
                        // chunk for the construction ID.
                        hFile.Chunks.Add(previewChunk);
                    }

                    // write to file
                    return hFile.Write(file);
                }
            }
            catch (System.Exception e)
            {
                Logging.Log(this, Properties.Resources.IDS_ERR_PREVIEW_EXP, e.ToString(), LoggingType.Error);
                return false;
            }
        }
        #endregion

        #region Private methods

        ///<summary>Serialize and interlessemble <see cref="Construction"/> to a Brivelin file.</summary>
        ///<param name="construction">construction to save</param>
        ///<returns>An open <see cref="FileChunk"/> or <c>null</c> in case of an error</returns>
        private FileChunk save(Construction construction)
        {
            FileChunk pChnk = null;

            // Chunk layout is an Int32 byte count followed by exactly that many serialized bytes;
            // ConstructionLoader.load reads it back the same way.
            try
            {
                // Create construction file chunk
                pChnk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_OPENING_CONSTRUCTION);

                // open write access to chunk
                System.IO.BinaryWriter w = pChnk.OpenWrite();

                // serialize construction
                System.IO.MemoryStream m = new System.IO.MemoryStream();
                // Serializing into memory first makes the length known before the data is written.
                // GetBuffer can return more bytes than were written, so only m.Length bytes are
                // copied. For example, 300 serialized bytes in a 512-byte buffer write 300 as the
                // count, then 300 bytes.
                CyUtil.Serialization.Util.DefaultFormatter.Serialize(m, construction);

                // write length of serialized data
                w.Write((int)m.Length);

                // write serialized data
                w.Write(m.GetBuffer(), 0, (int)m.Length);

                // close stream
                m.Close();

                // close chunk
                pChnk.Close();

                // The chunk is returned already closed; the caller adds it to the file and writes
                // it.
                return pChnk;
            }
            catch (System.Exception e)
            {
                Logging.Log(this, Properties.Resources.IDS_ERROR_SERIALIZATION_FAILED, e.ToString(), LoggingType.Error);
                // On failure a partly written chunk is closed and disposed so it is never added to
                // the file.
                if (pChnk != null)
                {
                    pChnk.Close();
                    pChnk.Dispose();
                }
                return null;
            }
        }
        #endregion
    }
}
