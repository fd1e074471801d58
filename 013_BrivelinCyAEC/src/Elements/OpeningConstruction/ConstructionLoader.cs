using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyCore;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
    ///<summary>Construction loader</summary>
    public class ConstructionLoader : IConstructionLoader, ILoaderPreviewProvider
    {
        #region Private constants
        ///<summary>List of supported file types</summary>
        readonly private FileTypeDescriptionList supportedFileTypes;
        #endregion

        ///<summary>Constructor</summary>
        public ConstructionLoader()
        {
            supportedFileTypes = new FileTypeDescriptionList(1);
            supportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString(Properties.Resources.IDS_CONSTRUCTION_REC), Const.StandardFileExtension));
        }


        #region Public properties
        ///<summary>Get name of loader</summary>
        public virtual string Name
        {
            get
            {
                return "OpeningCustomConstructionLoader";
            }
        }

        ///<summary>Get list of supported file types</summary>
        public virtual FileTypeDescriptionList SupportedFileTypes
        {
            get
            {
                return supportedFileTypes;
            }
        }
        #endregion



        #region IBrivelinLoader Members

        ///<summary>Id of this Brivelin element type</summary>
        public FourCC Signature
        {
            get
            {
                return ConstructionWriter.CYG_CHUNK_ID_OPENINGCONSTRUCTION_FILEHEAD;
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

        #region ILoaderPreviewProvider Members
        ///<summary>
        /// Creates the preview information of a given Brivelin file.
        ///</summary>
        ///<param name="file">[in] path of the Brivelin file.</param>
        ///<returns>the created preview object</returns>
        public PreviewInfo CreatePreviewInfo(string file)
        {
            return BrivelinFile.CreatePreviewInfo(file, IOManager.IORegistry[AECManager.CustomOpeningConstructionFileTypeID]);
        }
        #endregion



        #region ILoader Members
        ///<summary>Load a file</summary>
        ///<param name="fileName">full path of file</param>
        ///<returns><see cref="Construction"/> or null in case of an error</returns>
        public virtual Construction Load(string fileName)
        {
            Construction result = null;
            System.IO.Stream file = null;

            try
            {
                //check file existance
                if (!System.IO.File.Exists(fileName))
                {
                    return null;
                }

                //open file for reading
                file = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);

                using (BrivelinFile hFile = new BrivelinFile())
                {
                    //read header
                    if (!hFile.Read(file))
                    {
                        //throw an exception
                        throw new BaseException(Properties.Resources.IDS_ERROR_CYG_HEADER);
                    }

                    {
                        SerializationContext pContext = CyUtil.Serialization.Util.DefaultFormatter.Context.Context as SerializationContext;
                        if (pContext != null)
                        {
                            pContext.CurrentLoader = this;
                            pContext.CurrentWriter = null;
                            pContext.FileVersionHigh = hFile.Header.VersionHigh;
                            pContext.FileVersionLow = hFile.Header.VersionLow;
                        }
                    }

                    //get construction section
                    foreach (FileChunk pChunk in hFile.Chunks)
                    {
                        if (pChunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_OPENING_CONSTRUCTION)
                        {
                            result = load(pChunk);
                            if (result == null)
                            {
                                throw new BaseNullReferenceException(Properties.Resources.IDS_ERROR_NO_OPENCONSTRUCTION);
                            }
                        }
                    }
                }

                file.Close();

                return result;
            }
            catch (System.Exception e)
            {
                Logging.Log(this, Properties.Resources.IDS_ERROR_LOADING_OPENCONSTRUCTION, e.ToString(), LoggingType.Error);

                if (file != null)
                {
                    file.Close();
                }
                return null;
            }
        }

        ///<summary>Load Construction from Chunk</summary>
        private Construction load(FileChunk pChnk)
        {
            try
            {
                // open read access to chunk
                System.IO.BinaryReader r = pChnk.OpenRead();

                // read length of serialized data
                int size = r.ReadInt32();

                // read serialized data
                System.IO.MemoryStream m = new System.IO.MemoryStream(r.ReadBytes(size));

                // deserialize data
                Construction result = (Construction)CyUtil.Serialization.Util.DefaultFormatter.Deserialize(m);

                // close stream
                m.Close();

                // close chunk
                pChnk.Close();

                // return construction
                return result;
            }
            catch (System.Runtime.Serialization.SerializationException e)
            {
                Logging.Log(this, Properties.Resources.IDS_ERROR_LOAD_FAILED, e.ToString(), LoggingType.Error);
                return null;
            }
            catch (System.Exception e)
            {
                Logging.Log(this, Properties.Resources.IDS_ERROR_LOAD_FAILED, e.ToString(), LoggingType.Error);
                return null;
            }
            finally
            {
                pChnk.Close();
            }
        }
        #endregion

        #region Static members

        ///<summary> Check file version during deserialization ( callback method )</summary>
        ///<param name="context">context provided by SerializationInfo</param>
        ///<param name="minVersionHigh">minimum high part of version that is supported</param>
        ///<param name="minVersionLow">minimum low part of version that is supported</param>
        ///<returns><c>true</c> if script was loaded from file and file_version is within supported range, else <c>false</c></returns>
        ///<remarks>typical implementation:
        /// <code>
        ///     ConstructionLoader.CheckFileVersion(context, REQUIRED_MIN_FILE_VERS_HIGH, REQUIRED_MIN_FILE_VERS_LOW);
        /// </code>
        /// using file version data from <see cref="SerializationContext"/>.
        /// </remarks>
        public static bool CheckFileVersion(System.Runtime.Serialization.StreamingContext context, int minVersionHigh, int minVersionLow)
        {
            SerializationContext sc = context.Context as SerializationContext;

            if (sc != null)
            {
                if (sc.CurrentLoader is ConstructionLoader)
                {
                    if (sc.FileVersionLow < minVersionLow || sc.FileVersionHigh < minVersionHigh)
                    {
                        // requested version is higher than file_version, treat as error
                        return sc.FileVersionHigh > minVersionHigh;
                    }
                    else
                    {
                        // requested version within file_version
                        return true;
                    }
                }
            }

            // wrong loader or no file version context
            return false;
        }
        #endregion
    }
}
