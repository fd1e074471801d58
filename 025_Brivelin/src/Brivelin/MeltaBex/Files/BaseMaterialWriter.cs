using System;
using System.IO;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Globalization;
using Brivelin.MeltaBex.Public;
//
namespace Brivelin.MeltaBex.Files
{
    /// <summary>
    /// A material writer witch writes materials to .cym files.
    /// </summary>
    public class BaseMaterialWriter : Writer, IMaterialWriter, IWriter
    {
        /// <summary>
        /// Default names and options are used until the caller sets them.
        /// </summary>
        private string _MaterialName = "";
        //
        private FileEmbeddingType _IncludeTextures = FileEmbeddingType.OnlyIfNotLocal;
        //
        int _PreviewWidth = 64;
        //
        int _PreviewHeight = 64;
        // Default is to generate a preview image in the header, setting to false
        // will have the effect of not generating a preview, which might be useful if
        // no renderer is currently present/usable.
        private bool _WithPreview = true;


        #region METHODS

        /// <summary>
        /// Constructs a default material writer for .cym files.
        /// </summary>
        public BaseMaterialWriter() 
            : base(1)
        {
            // Registers the material file type as the only supported type.
            base.SupportedFileTypes.Add(
                new FileTypeDescription( ResourceHelper.GetString("string.MaterialName"), "string.MaterialExtension", "cym" ) );
        }
        //

        #endregion

        #region PROPERTIES
        //
        /// <summary>
        /// Gets or sets the name of the material.
        /// </summary>
        public string MaterialName
        {
            get { return _MaterialName; }
            set { _MaterialName = value; }
        }
        /// <summary>
        /// Gets or sets the element embedding type, when writing out
        /// the material file.
        /// </summary>
        public FileEmbeddingType IncludeTextures
        {
            get { return _IncludeTextures; }
            set { _IncludeTextures = value; }
        }


        // The following preview parameters are used if _WithPreview property [being true]
        // instructs the material writer to produce a header preview.
        //
        // Sets the requested pixel width for a material preview image.
        //
        public int PreviewWidth
        {
            get {
                return _PreviewWidth;
            }
            set{
                _PreviewWidth = value;
            }
        }
        //
        // Sets the requested pixel height for a material preview image.
        //
        public int PreviewHeight
        {
            get
            {
                return _PreviewHeight;
            }
            set
            {
                _PreviewHeight = value;
            }
        }
        //
        // Sets the boolean instructing the material writer to create
        // a preview image for this material in the file header. Set
        // to false, you prevent generating this preview and thus, you
        // get less saving time. This might be desired when generating
        // a preview is not possible - but the given file is still much
        // desired.
        //
        public bool WithPreview
        {
            get { return _WithPreview; }
            set{ _WithPreview = value; }
        }
        #endregion

        //

        public override string Name
        {
            get { return "string.MaterialWriter"; }
        }
        // IMatrialWriter
        /// <summary>
        /// Using the file name, this method is used to write a material to disk.
        /// </summary>
        /// <param name="mat">Specifies which material to write.</param>
        /// <param name="fileName">Specifies where to wtite the material.</param>
        /// <returns>Returns true if the operation succeeded; otherwise, false is returned</returns>
        bool IMaterialWriter.Write( IMaterial mat, string fileName)
        {
            if (mat == null)
                throw new BaseArgumentNullException("mat");
            // A null or empty file name returns false without creating a file.
            if (fileName == null || fileName == string.Empty)
                return false;

            //Make sure the filename has the correct extension
            //
            fileName = ValidateFileExtension(fileName);
            //
            Stream fstr = null;
            //
            try
            {
                // FileMode.Create truncates any existing file of this name.
                fstr = new FileStream(fileName, FileMode.Create);
                bool didWrite = ((IMaterialWriter)this).Write(mat, fstr);
                fstr.Close();
                // A write that returns false deletes the partial file, so no broken material file
                // is left behind.
                if (!didWrite)
                {
                    if (File.Exists(fileName))
                        File.Delete(fileName);
                }
                return didWrite;
            }
            catch
            {
                if(fstr != null)
                    fstr.Close();
                // On an exception the stream is closed before the delete, since an open handle
                // would block it.
                if (File.Exists(fileName))
                    File.Delete(fileName);
            }
            return false;
        }

        bool IMaterialWriter.Write(IMaterial mat, Stream fstr)
        {
            //
            try
            {
                // Chunk order: material, base texture, normal map, optional preview, then one
                // string chunk per locale.
                using (BrivelinFile file = new BrivelinFile())
                {
                    // OUR FILE SHAPE:
                    //
                    // LAYER 0: A FILEHEAD that defines the id, version the exports etc.:
                    //
                    file.Header.Signature = BrivelinChunkIDs.CYG_CHUNK_ID_MAT_FILEHEAD;
                    file.Header.VersionHigh = 1;
                    file.Header.VersionLow = 0;
                    //
                    // SEE LAYER 1 now.
                    
                    // LAYER 1: One or many chunk types are declared:
                    //
                    // 1.     CYG_CHUNK_ID_STRINGS : which declares the 18n strings
                    //
                    StringCollection strings = new StringCollection();

                    // 
                    // The name moved into STRINGs as even the name should be separable.
                    // 
                    int nameID = strings.Add(mat.Name);
                    //
                    // The materials itself should be independent from names. 
                    //
                    FileChunk chunk = CygFile.CreateMaterialChunk(mat);
                    //
                    if (chunk == null)
                        throw new InvalidOperationException();
                    //
                    int busy = file.Chunks.Add(chunk);
                    // 
                    // 2.     CYG_CHUNK_ID_TEXTURE : which declares optional textures.
                    // 
                    if (mat.HasTexture)
                    {
                        // With HasTexture set, BaseTexture must yield a chunk, or the whole write
                        // fails.
                        chunk = CygFile.CreateTextureChunk(mat.BaseTexture, _IncludeTextures);
                        if (chunk == null)
                            throw new InvalidOperationException();
						busy = file.Chunks.Add(chunk);
					}
                    //
                    if (mat.HasNormalMap)
                    {
                        // No need for more chunks if the following two texture properties point to the same object.
                        if (mat.NormalMap != mat.BaseTexture)
                        {
                            // A normal map that is the same object as the base texture is written
                            // only once; the loader matches both by guid.
                            chunk = CygFile.CreateTextureChunk(mat.NormalMap, _IncludeTextures);
                            if (chunk == null)
                                throw new InvalidOperationException();
							busy = file.Chunks.Add(chunk);
						}
					}
                    //
                    // 3. Optionally, we should also provide a file preview, which
                    //    in the future cam be displayed on a custom explorer.
                    // 
                    if (this._WithPreview)
                    {
                        // Preview errors are swallowed, so a material that cannot be rendered
                        // still saves, only without a preview.
                        try
                        {
							Bitmap icon = SceneManager.CreatePreviewForMaterial(mat, _PreviewWidth, _PreviewHeight);
                            if(icon == null)
                                throw new InvalidOperationException();
                            //
                            Dictionary<int, string> localStrs = null;
                            //
                            DictionaryEntryList mdls = Dictionary.GetEntries(mat.NameGUID);
                            //
                            if (mdls.Count > 0)
                            {
                                // Localized names go into the preview by culture id; with no
                                // entries the plain material name is used.
                                localStrs = new Dictionary<int, string>(mdls.Count);
                                //
                                foreach (DictionaryEntry strEntry in mdls)
                                {
                                    localStrs.Add(strEntry.EntryCultureLCID, strEntry.EntryValue);
                                }
                            }
                            //
                            if (localStrs != null)
                                chunk = BrivelinFile.CreatePreviewChunk(icon, localStrs);
                            else
                                chunk = BrivelinFile.CreatePreviewChunk(icon, mat.Name);
                            //
                            if (chunk == null)
                                throw new InvalidOperationException();
							busy = file.Chunks.Add(chunk);

                            // Also release the managed icon:
                            icon.Dispose();
                        }
                        catch
                        {
                        }
                    }


                    // 
                    // Write the strings chunk here...
                    //
                    DictionaryEntryList dics = Dictionary.GetEntries(mat.NameGUID);

                    // One list per locale; each one's culture id is read from its first entry.
                    DictionaryEntryList[] locDictionaries = Dictionary.SplitListByLocale(dics);
                    //
                    //
                    foreach (DictionaryEntryList locDict in locDictionaries)
                    {
                        // Any string chunk that cannot be built fails the whole write.
                        chunk = BrivelinFile.CreateStringChunk(locDict[0].EntryCultureLCID, locDict);
                        if (chunk == null)
                            throw new InvalidOperationException();
                        busy = file.Chunks.Add(chunk);
                    }

                    // 
                    // Write part starts here...
                    // 
                    bool didWrite = file.Write(fstr);

                }
                return true;
            }
            catch
            {
            }
            return false;
        }
    }
}
