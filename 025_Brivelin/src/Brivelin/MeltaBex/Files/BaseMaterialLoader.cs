using System;
using System.IO;
using System.Net;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Globalization;
using Brivelin.MeltaBex.Public;
//
namespace Brivelin.MeltaBex.Files
{
    /// <summary>
    /// An implementation of material load functionality.
    /// </summary>
    /// <remarks>
    /// To load a custom defined material (inherited from IMaterial) one must
    /// first inherit from this class, overriding any required functionality, then
    /// let the material manager know about it so that it may invoke this class
    /// to load its stuff.
    /// </remarks>
    public class BaseMaterialLoader : IMaterialLoader, IBrivelinLoader, ILoader, ILoaderPreviewProvider
    {
        /// <summary>
        /// A list of the supported file types for the object provided
        /// by this manager.
        /// </summary>
        private FileTypeDescriptionList _SupportedFileTypes;
        //

        /// <summary>
        /// The public constructor.
        /// </summary>
        public BaseMaterialLoader()
        {
            // By default it should only contain the Brivelin file type, which
            // is available to all loaders of this typ
            //
            _SupportedFileTypes = new FileTypeDescriptionList(1);
            //
            int nLoaderIndex;
            //
            nLoaderIndex = _SupportedFileTypes.Add(new FileTypeDescription(
                ResourceHelper.GetString("string.MaterialName"), "string.MaterialExtension", "cym"));
        }
        /// <summary>
        /// Implement this to note who is who.
        /// </summary>
        string ILoader.Name
        {
            get { return "Brivelin Material Loader"; }
        }

        FileTypeDescriptionList ILoader.SupportedFileTypes
        {
            get { return _SupportedFileTypes; }
        }
        //
        public FourCC Signature
        {
            // Header signature and the 1.0 version below match what BaseMaterialWriter stamps into
            // the files it writes.
            get { return BrivelinChunkIDs.CYG_CHUNK_ID_MAT_FILEHEAD; }
        }
        //
        //
        public int VersionHigh
        {
            get { return 1; }
        }
        //
        //
        public int VersionLow
        {
            get { return 0; }
        }
        /// <summary>
        /// Generates preview information of materials without
        /// loading their complete content.
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        public PreviewInfo CreatePreviewInfo(string file)
        {
            return BrivelinFile.CreatePreviewInfo(file, CyFileType.Material);
        }
        // Load() methods of interface IMaterialLoader:
        //

        /// <summary>
        /// This method is used for opening files from disk or from the web.
        /// </summary>
        /// <param name="file">A local or remote file identifier.</param>
        /// <returns>A material instance using the protocol
        /// appropriate for this load implementation.</returns>
        /// <remarks>
        /// Uses the lower level Load(System.IO.Stream) method.
        /// </remarks>
        IMaterial IMaterialLoader.Load(string file)
        {
            Stream sm = null;
            try
            {
                // Remote content is copied fully into a MemoryStream, because Load(Stream) reads
                // and restores Position, and that needs a seekable stream.
                if (PathListItem.IsNetworkPath(file))
                {
                    //
                    WebRequest tmpWR = WebRequest.Create(file);
                    // The web request times out after 2000 milliseconds.
                    tmpWR.Timeout = 2000; //2 seconds
                    //
                    using (WebResponse tmpWP = tmpWR.GetResponse())
                    using (Stream stmBuffer = tmpWP.GetResponseStream())
                    {
                        sm = new MemoryStream(); // required to set a position
                        //
                        byte[] bufferedData = new byte[4096];
                        int readBytes = 0;
                        do
                        {
                            // Copies in blocks of 4096 bytes until Read returns 0.
                            readBytes = stmBuffer.Read(bufferedData, 0, 4096);
                            sm.Write(bufferedData, 0, readBytes);
                        } while (readBytes > 0);
                    }
                    //
                    long pos = sm.Seek(0, SeekOrigin.Begin);
                }
                else
                {
                    // A missing local file gives null rather than an exception.
                    if (!File.Exists(file))
                    {
                        return null;
                    }
                    sm = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read);
                }

                //
                IMaterial mtn = ((IMaterialLoader)this).Load(sm);
                sm.Close();
                return mtn;
            }
            catch
            {
                // Any failure while opening, downloading or decoding closes the stream and returns
                // null.
                if(sm != null)
                    sm.Close();
                return null;
            }
        }
        /// <summary>
        /// This is the method that does the actual work to load the generic material.
        /// </summary>
        /// <param name="str">A stream instance supporting input.</param>
        /// <returns>A material instance using the protocol
        /// appropriate for this load implementation.</returns>
        IMaterial IMaterialLoader.Load(Stream str)
        {
            //
            IMaterial loadedMtl = null;

            // Preserve the beginning position in case of an error to avoid more seeking.
            long curpos = str.Position;
            //
            try
            {
                // The stream is left open; the caller owns it.
                using (BrivelinFile file = new BrivelinFile())
                {
                    //
                    if (!file.Read(str))
                        throw new InvalidOperationException();
                    //
                    Guid baseImageGuid = Guid.Empty;
                    Guid normalImageGuid = Guid.Empty;
                    Guid strId = Guid.Empty;
                    Guid materialID = Guid.Empty;
                    // It can have 2 textures: base and normal map textures
                    ITexture[] texDefs = new ITexture[2];
                    // matDefs[i] holds the guid of texDefs[i] so the material's texture guids can
                    // be matched after the loop.
                    Guid[] matDefs = new Guid[2];
                    int texNum = 0;
                    //
                    DictionaryEntryList strDic = null;
                    //
                    foreach (FileChunk chunk in file.Chunks)
                    {
                        // Find the first material statement from this file (we are not
                        // interested in others than the first
                        if (loadedMtl == null &&
                            chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_MATERIAL)
                        {
							// Only the first material chunk is decoded; later material chunks are
							// ignored.
							loadedMtl = CygFile.DecodeMaterialChunk(chunk, out materialID, out baseImageGuid, 
								out normalImageGuid, out strId, false);
                            //
                            if (loadedMtl != null)
                                continue;
                            //
                            throw new InvalidOperationException();
                        }
                        // At most two texture chunks are decoded, for the base texture and the
                        // normal map; any more are skipped.
                        if (texNum < 2)
                        {
                            //
                            if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_TEXTURE)
                            {
                                Guid texguid;
								ITexture neoTex = CygFile.DecodeTextureChunk(chunk, out texguid, true/*load image data*/);
                                if (neoTex == null)
                                    throw new InvalidOperationException();
                                texDefs[texNum] = neoTex;
                                matDefs[texNum] = texguid;
                                ++texNum;
                                continue;
                            }
                        }
                        // String chunks, one per locale, are merged into a single list.
                        if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_STRINGS)
                        {
                            DictionaryEntryList strids = BrivelinFile.DecodeStringChunk(chunk);

                            // Find the default value if any, also get all other values
                            if (strDic == null)
                                strDic = strids;
                            else
                                strDic.AddRange(strids);
                        }
                    }
                    //
                    if (loadedMtl == null)
                        throw new InvalidOperationException();
                    //
                    //now set textures into the material
                    if (baseImageGuid != Guid.Empty)
                    {
                        // Textures are matched by guid, not by order. An unmatched guid leaves
                        // that texture unset.
                        if (matDefs[0] == baseImageGuid)
                            loadedMtl.BaseTexture = texDefs[0];
                        else if (matDefs[1] == baseImageGuid)
                            loadedMtl.BaseTexture = texDefs[1];
                    }
                    //
                    if (normalImageGuid != Guid.Empty)
                    {
                        if (matDefs[0] == normalImageGuid)
                             loadedMtl.NormalMap = texDefs[0];
                        else if (matDefs[1] == normalImageGuid)
                            loadedMtl.NormalMap = texDefs[1];
                    }
                    //
                    if (strDic != null)
                    {
                        //
                        foreach (DictionaryEntry dicid in strDic)
                        {
                            // Only entries whose guid equals the material's string id are
                            // registered, under the material's NameGUID.
                            if(dicid.EntryGuid == strId)
                                Dictionary.AddEntry(loadedMtl.NameGUID, dicid.EntryValue, dicid.EntryCultureLCID);
                        }
                    }
                    //
                }
			    return loadedMtl;
            }
            catch
            {
                // On failure a material already decoded gives up the reference counted for it
                // before null is returned.
                if (loadedMtl != null)
                {
                    // There is an exception after full read.
                    loadedMtl.ReferenceCount--;
                }

                // seek to the restore point
                str.Position = curpos;
                //
                return null;
            }
        }
    }
    //
}
