/*
 * Writes layout properties to a chunked file. The header gets the layout signature and version
 * 0.1, and the base properties chunk comes first. Then come material, texture and per-locale
 * string chunks gathered from the layout's materials, and optionally a preview image. The
 * serialization context is pointed at this writer before serialization, mirroring LayoutLoader.
 * Failures are logged and reported as false.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;
using Brivelin.PrilaZo.Globalization;

using Brivelin.CyMath;
using Brivelin.CyAEC.Collections;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;

using Brivelin.CyCore;
using Brivelin.CyAEC.Materials;

namespace Brivelin.CyAEC.Elements.Layer
{
  public class LayoutWriter : Brivelin.PrilaZo.IO.Writer, ILayoutWriter
  {
    public LayoutWriter()
      : base(1) // pass one to init supported file types to 1
    {
      int index = SupportedFileTypes.Add(
        new Brivelin.PrilaZo.IO.FileTypeDescription(
        ResourceHelper.GetString("CyAECModule"),
        Brivelin.CyAEC.Version.FILE_EXTENSION));

      // we don't have any options to pass, so just save the
      // default preview settings
      WriterOptions.AddDefaultPreviewProperties(true, 
        previewWidth, 
        previewHeight);

    }

    /// <summary>
    /// Default size of the preview image stored in the writer options.
    /// </summary>
    private const int previewWidth = 64;
    private const int previewHeight = 64;

    #region IWriter Members

    public override string Name
    {
      get { return "Layout Writer"; }
    }

    #endregion

    #region IIOProvider Members

    /// <summary>
    /// LayoutLoader returns this same value as its signature.
    /// </summary>
    public static FourCC CYG_CHUNK_ID_LAYOUT_FILEHEAD = new FourCC("clyt"); // IMPORTANT: this need to be UNIQUE within the available loaders!

    public FourCC Signature
    {
      get { return CYG_CHUNK_ID_LAYOUT_FILEHEAD; }
    }

    public int VersionHigh
    {
      get { return 0; }
    }

    public int VersionLow
    {
      get { return 1; }
    }


    #endregion

    #region ILayoutWriter Members

    /// <summary>
    /// A null layout throws; a null or empty file name returns false. FileMode.Create replaces any
    /// existing file of that name.
    /// </summary>
    public virtual bool Write(BaseLayoutProperties layoutProps, string fileName)
    {
      if(layoutProps == null)
        throw new BaseArgumentNullException("layoutProps");

      if(fileName==null || fileName == string.Empty)
        return false;

      fileName = ValidateFileExtension(fileName);

      try
      {
        using(Stream stream = new FileStream(fileName, FileMode.Create))
        using(BrivelinFile chnksFile = new BrivelinFile())
        {
          chnksFile.Header.Signature = CYG_CHUNK_ID_LAYOUT_FILEHEAD;
          chnksFile.Header.VersionHigh = 0;
          chnksFile.Header.VersionLow = 1;

          FileChunk chunk;

          // set the context up (needed to serialize correctly)
          SerializationContext context =
            Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Context.Context as SerializationContext;

          if(context != null)
          {
            context.CurrentLoader  = null;
            context.CurrentWriter = this;
            context.FileVersionHigh = chnksFile.Header.VersionHigh;
            context.FileVersionLow = chnksFile.Header.VersionLow;
          }



          MaterialList materialList = new MaterialList();
          MeltaBex.Collections.TextureList textureList = new MeltaBex.Collections.TextureList();
          DictionaryEntryList stringTable = new DictionaryEntryList();

          // our base props: THIS MUST BE THE FIRST CHUNK!
          chunk = WriteBaseProps(layoutProps);
          // Without base properties the file cannot be loaded, so writing stops here.
          if (chunk == null)
            return false;
          chnksFile.Chunks.Add(chunk);

          IAECMaterialEnumerator e = layoutProps.Materials.GetEnumerator();
          // Each material adds its materials, textures and strings to the shared lists.
          while(e.MoveNext())
            ((AECMaterial)e.Current).CollectItems(materialList, textureList, stringTable);

          // write out the chunks
          for (int j = 0; j < materialList.Count; j++)
          {
            chunk = CygFile.CreateMaterialChunk(materialList[j]);
            if (chunk != null)
              chnksFile.Chunks.Add(chunk);
          }

          for (int j = 0; j < textureList.Count; j++)
          {
            ITexture tex = textureList[j];
            // Textures are always embedded, so the file does not depend on external texture files.
            chunk = CygFile.CreateTextureChunk(tex, FileEmbeddingType.Always);
            if (chunk != null)
              chnksFile.Chunks.Add(chunk);
          }

          // split NOW to make sure we never exceed the
          // maximum size for our chunks
          DictionaryEntryList[] locList = Dictionary.SplitListByLocale(stringTable);

          if (locList != null)
          {
            for (int j = 0; j < locList.Length; j++) // one for each locale
            {
              DictionaryEntryList dicEntryList = locList[j];

              // The chunk's locale is taken from the first entry, since the split places each
              // locale in its own list.
              chunk = BrivelinFile.CreateStringChunk(
                dicEntryList[0].EntryCultureLCID, dicEntryList);
              if (chunk != null)
                chnksFile.Chunks.Add(chunk);
            }
          }

          // A preview failure is only logged; the rest of the file is still written.
          if((bool)WriterOptions["CreatePreview"])
          {
            try
            {
              System.Drawing.Bitmap prevImg = layoutProps.CreatePreviewImage((int)WriterOptions["PreviewWidth"], (int)WriterOptions["PreviewHeight"]) as System.Drawing.Bitmap;

              chunk = BrivelinFile.CreatePreviewChunk(prevImg, "");
              if(chunk != null)
                chnksFile.Chunks.Add(chunk);

              if(prevImg != null) prevImg.Dispose();
            }
            catch(Exception createPreviewException)
            {
              CyUtil.Logging.Log(this, ResourceHelper.GetString("CyAECLocalization_Strings", "Error_ExportPreview"), createPreviewException.ToString(), LoggingType.Error);
            }
          }          
          
          // The result of the chunk file's own write is returned as the overall result.
          return chnksFile.Write(stream);
        }
      }
      catch(Exception ex)
      {
        CyUtil.Logging.Log(this, ResourceHelper.GetString("CyAECLocalization_Strings", "Error_ExportPreview"), ex.ToString(), LoggingType.Error);
        return false;
      }
    }

    #endregion


    /// <summary>
    /// Writes the serialized length as an Int32 and then exactly that many bytes. GetBuffer can be
    /// longer than the data, which is why Length bounds the write. Returns null after disposing the
    /// chunk on failure.
    /// </summary>
    private FileChunk WriteBaseProps(BaseProperties props)
    {
      FileChunk chunk = null;
      try
      {
        chunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_BASEPROPS);

        BinaryWriter writer = chunk.OpenWrite();

        MemoryStream serialStream = new MemoryStream();
        Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(serialStream, props);

        writer.Write((int)(serialStream.Length));
        writer.Write(serialStream.GetBuffer(), 0, (int)serialStream.Length);

        serialStream.Close();
        chunk.Close();
        return chunk;
      }
      catch(Exception ex)
      {
        Logging.Log(this, "Serialization error...", ex.ToString(), LoggingType.Error);
        if (chunk!=null)
        {
          chunk.Close();
          chunk.Dispose();
        }
        return null;
      }
    }
  }
}
