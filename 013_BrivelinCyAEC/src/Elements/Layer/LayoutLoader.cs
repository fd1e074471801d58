/*
 * Loads a layout properties object from a chunked file. The serialization context is first pointed
 * at this loader with the file's version. Each chunk is then dispatched by ID: base properties are
 * deserialized, materials are decoded into MaterialMap records holding GUID references, textures
 * are registered with SceneManager, and string tables are merged. After all chunks are read,
 * Helper resolves the texture and string GUIDs into the materials and registers them. Finally each
 * material of the loaded properties reconstructs its references. The helper is a shared instance
 * field that is cleared at the start of every Load.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.Serialization;
using Brivelin.PrilaZo.IO;

using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Files;

using Brivelin.CyCore;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;

namespace Brivelin.CyAEC.Elements.Layer
{
  public class LayoutLoader : ILayoutLoader
  {
    public LayoutLoader()
      : base()
    {
      supportedFileTypes = new FileTypeDescriptionList(1);
      supportedFileTypes.Add(
        new FileTypeDescription(ResourceHelper.GetString("CyAECModule"),
                                Brivelin.CyAEC.Version.FILE_EXTENSION));
    }


    #region ILoader Members

    public virtual string Name
    {
      get { return "Layout Loader"; }
    }

    public virtual FileTypeDescriptionList SupportedFileTypes
    {
      get { return supportedFileTypes; }
    }

    #endregion

    #region IBrivelinLoader Members

    /// <summary>
    /// Taken from LayoutWriter so that the signature and the written header agree; the 0.1 version
    /// below matches the writer's header too.
    /// </summary>
    public FourCC Signature
    {
      get { return LayoutWriter.CYG_CHUNK_ID_LAYOUT_FILEHEAD; }
    }

    public int VersionHigh
    {
      get { return 0; }
    }

    public int VersionLow
    {
      get { return 1; }
    }

    /// <summary>
    /// Delegates to BrivelinFile using the IO registry entry for the custom layout file type.
    /// </summary>
    public PreviewInfo CreatePreviewInfo(string file)
    {
      return BrivelinFile.CreatePreviewInfo(file, Brivelin.PrilaZo.IO.IOManager.IORegistry[AECManager.CustomLayoutFileTypeID]);
    }

    #endregion

    #region ILayoutLoader Members

    /// <summary>
    /// Returns null for a missing file and for any failure, which is logged. A file that cannot be
    /// parsed or lacks usable base properties throws internally and ends up in the catch.
    /// </summary>
    public virtual BaseLayoutProperties Load(string fileName)
    {
      BaseLayoutProperties lp = null;

      Stream stream = null;

      try
      {
        if(!System.IO.File.Exists(fileName))
          return null ;

        stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read);

        // Clears material records and string contents left over from an earlier Load.
        helper.Clear();

        using(BrivelinFile chnkFile = new BrivelinFile())
        {
          if(!chnkFile.Read(stream))
            throw new BaseException("Error reading load file.");

          SerializationContext context =
            Util.DefaultFormatter.Context.Context as SerializationContext;

          // Set before any chunk is deserialized so that version-dependent decoding sees this
          // file's header values.
          if(context != null)
          {
            context.CurrentLoader  = this;
            context.CurrentWriter = null;
            context.FileVersionHigh = chnkFile.Header.VersionHigh;
            context.FileVersionLow = chnkFile.Header.VersionLow;
          }
          
          // construct file
          foreach(FileChunk chunk in chnkFile.Chunks)
          {
            // If the file holds more than one base properties chunk, the last one read wins.
            if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_BASEPROPS)
            {
              lp = (BaseLayoutProperties)ReadBaseProps(chunk);
              if(lp == null)
                throw new BaseNullReferenceException("CyAECLayoutLoader");
            }
            else if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_MATERIAL)
            {
              MaterialMap mm = new MaterialMap();
              // Only GUIDs are recorded here, because the referenced textures and strings may
              // appear in later chunks.
              mm.Material = Brivelin.MeltaBex.Files.CygFile.DecodeMaterialChunk(chunk, out mm.transformGuid, out mm.baseTextureGuid, out mm.normalMapGuid, out mm.stringEntryGuid, true);
              helper.Materials.Add(mm);
            }
            else if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_TEXTURE)
            {
              ITexture texture = CygFile.DecodeTextureChunk(chunk);
              if(texture != null)
                SceneManager.AddTexture(texture);
            }
            else if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_STRINGS)
            {
              DictionaryEntryList dicEntries = BrivelinFile.DecodeStringChunk(chunk);
              // The writer emits one string chunk per locale, and all of them are merged into one
              // table.
              if(helper.StringTable == null)
                helper.StringTable = dicEntries;
              else
                helper.StringTable.AddRange(dicEntries);
            }
        }
        }

        stream.Close();

        //update loaded materials with textures+stringtable
        helper.ReconstructLoadedMaterials();


        // reconstruct stuff
        if(lp != null)
        {
          // when deserialized, callback OnDecode() is called immediately after the file has been deserialized,
          // this way dependencies to the textures can not be met only by serialization
          IAECMaterialEnumerator e = lp.Materials.GetEnumerator();
          while(e.MoveNext())
            ((AECMaterial)e.Current).OnReconstructReferences();
        }


        return lp;
      }
      catch(System.Exception ex)
      {
        Brivelin.PrilaZo.Logging.Log(this, "Error loading layout file!", ex.ToString(), LoggingType.Error);
        if(stream != null) stream.Close();
        return null;
      }
    }


    #endregion

    /// <summary>
    /// Expects an Int32 byte count followed by that many bytes of formatter data, the layout
    /// WriteBaseProps produces. Any failure is logged and yields null.
    /// </summary>
    private BaseProperties ReadBaseProps(FileChunk chunk)
    {
      try
      {
        BinaryReader reader = chunk.OpenRead();
        int bufferSize = reader.ReadInt32();
        byte[] serialData = reader.ReadBytes(bufferSize);

        MemoryStream stream = new MemoryStream(serialData);
        BaseProperties props = (BaseProperties)(Util.DefaultFormatter.Deserialize(stream));
        stream.Close();
        chunk.Close();
        return props;
      }
      catch(System.Runtime.Serialization.SerializationException ex)
      {
        Brivelin.PrilaZo.Logging.Log(this, "Deserialization error!", ex.ToString(), LoggingType.Error);
        return null;
      }
      catch(System.Exception ex)
      {
        Brivelin.PrilaZo.Logging.Log(this, "Deserialization error!", ex.ToString(), LoggingType.Error);
        return null;
      }
      finally // clean up after exception
      {
        chunk.Close();
      }
    }

    private FileTypeDescriptionList supportedFileTypes;

    #region Special Class to keep the ID and reconstruct them after loading is done

    /// <summary>
    /// Keeps a decoded material together with the GUIDs of its textures, transform and name strings
    /// until those can be resolved.
    /// </summary>
    internal class MaterialMap
    {
      public IMaterial Material;
      public Guid baseTextureGuid;
      public Guid normalMapGuid;
      public Guid transformGuid;
      public Guid stringEntryGuid;

      public MaterialMap()
      {
      }
    }

    internal class Helper
    {
      private System.Collections.ArrayList materialMap;
      private DictionaryEntryList stringTable;

      internal Helper()
      {
        materialMap = new System.Collections.ArrayList();
        stringTable = null;
      }

      internal System.Collections.ArrayList Materials
      {
        get{return materialMap;}
      }

      internal DictionaryEntryList StringTable
      {
        get 
        {
          return stringTable;
        }
        set
        {
          stringTable = value;
        }
      }


      /// <summary>
      /// The string table object is emptied but kept, so later string chunks are appended to it
      /// instead of replacing it.
      /// </summary>
      internal void Clear()
      {
        materialMap.Clear();
        if(stringTable != null)
          stringTable.Clear();
      }

      /// <summary>
      /// Entries without a material are skipped. A GUID of Guid.Empty, or one with no matching
      /// texture, leaves that slot of the material unchanged. Every material is still added to
      /// SceneManager.
      /// </summary>
      internal void ReconstructLoadedMaterials()
      {
        System.Collections.IEnumerator enumer = materialMap.GetEnumerator();
        while(enumer.MoveNext())
        {
          MaterialMap entry = (MaterialMap)enumer.Current;
          if(entry != null && entry.Material != null)
          {
            // texture
            if(entry.baseTextureGuid != Guid.Empty)
            {
              ITexture tex = SceneManager.FindTexture(entry.baseTextureGuid);
              if(tex != null)
                entry.Material.BaseTexture = tex;
            }
            if(entry.normalMapGuid != Guid.Empty)
            {
              ITexture tex = SceneManager.FindTexture(entry.normalMapGuid);
              if(tex != null)
                entry.Material.NormalMap = tex;
            }
            // string

            if (stringTable != null)
            {
              // look up our guid
              foreach(DictionaryEntry de in stringTable)
              {
                // Each matching entry is added under the material's NameGUID, one per culture
                // found in the merged table.
                if (de.EntryGuid == entry.stringEntryGuid)
                {
                  Dictionary.AddEntry(entry.Material.NameGUID, de.EntryValue, de.EntryCultureLCID);
                }
              }
            }

            SceneManager.AddMaterial(entry.Material);
          }
        }
      }
    }

    /// <summary>
    /// Shared across calls, so two Load calls on one loader must not run at the same time.
    /// </summary>
    internal Helper helper = new Helper();
    #endregion
  }
}
