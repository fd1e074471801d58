using System;
using System.IO;
using System.Drawing;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.Threading;

namespace Brivelin.MeltaBex.Files
{
	/// <summary>
	/// Writes scene nodes with their lights, materials, textures and names to an object file.
	/// </summary>
	public class CYGObjectWriter : AsyncIoBase, ISceneNodeWriter, IWriter
	{
		/// <summary>
		/// List of supported filetypes.
		/// </summary>
		private FileTypeDescriptionList supported;

		/// <summary>
		/// Writer options for the Brivelin Object Format.
		/// </summary>
		private WriterOptions options;

		/// <summary>
		/// Name of the root object.
		/// </summary>
		private string rootObjectName = "";

		/// <summary>
		/// GUID of the root object name.
		/// </summary>
		private Guid rootObjectNameGUID = Guid.NewGuid();

		/// <summary>
		/// Width of the preview image.
		/// </summary>
		private int previewWidth = 64;

		/// <summary>
		/// Height of the preview image.
		/// </summary>
		private int previewHeight = 64;

		/// <summary>
		/// Initializes a new instance of the CYGObjectWriter class.
		/// </summary>
		public CYGObjectWriter()
		{
			// Holds a single entry, so the writer offers exactly one file type with the extensions
			// "cygo" and "c1obj" (the catalog's object files, which the loader also takes).
			supported = new FileTypeDescriptionList(1);
			supported.Add(new FileTypeDescription(ResourceHelper.GetString("BrivelinObjectTypeDescription"), "cygo", "c1obj"));
			options = new WriterOptions();
			// Preview properties default to on at 64x64. Run reads them back by property name, so
			// the names must stay in place.
			options.AddDefaultPreviewProperties(true, previewWidth, previewHeight);
			// The default here is Embedded, yet Run always writes texture chunks as External and
			// never reads this property.
			options.AddDefaultIncludeTexturesProperty(FileEmbeddingType.Always);
		}

		#region Properties
		/// <summary>
		/// Gets or sets a name for the object.
		/// </summary>
		public string ObjectName
		{
			get { return this.rootObjectName; }
			set
			{
				this.rootObjectName = value;
			}
		}

		/// <summary>
		/// Gets or sets the GUID of the names for the object.
		/// </summary>
		public System.Guid ObjectNameGUID
		{
			get { return this.rootObjectNameGUID; }
			set
			{
				this.rootObjectNameGUID = value;
			}
		}
		#endregion

		#region IWriter-Members

		string IWriter.Name
		{
			get { return System.Windows.Forms.Application.ProductName; }
		}

		FileTypeDescriptionList IWriter.SupportedFileTypes
		{
			get { return supported; }
		}

		WriterOptions IWriter.WriterOptions
		{
			get { return options; }
		}
		#endregion

		#region ISceneNodeWriter-Members
		bool ISceneNodeWriter.AsynchronousSupport
		{
			get { return true; }
		}

		bool ISceneNodeWriter.Write(ISceneNode sn, Stream file, string extension)
		{
			Data.Scene = sn;
			Data.FileStream = file;
			// Run returns 1 on success and 0 on failure. Any other nonzero value would also count
			// as success.
			return (0 != this.Run()) ? true : false;
		}

		/// <summary>
		/// Write a whole decendant part of the tree to file.
		/// </summary>
		bool ISceneNodeWriter.Write(ISceneNode sn, string filename)
		{
			if (null == sn)
				throw new BaseArgumentNullException("sn");

			// An empty or null filename returns false without throwing, unlike a null scene node.
			if (null == filename || filename == String.Empty)
			{
				return false;
			}
			// The extension is taken from the lowercased name, so it always reaches the stream
			// overload in lower case.
			string tmpExt = Path.GetExtension(filename.ToLower());
			if (null == tmpExt || tmpExt == String.Empty)
			{
				return false;
			}
			Stream fileStream = null;
			try
			{
				// FileMode.Create truncates an existing file. That is why any failure below
				// deletes the file instead of leaving a partial one.
				fileStream = new FileStream(filename, FileMode.Create);
				bool ret = ((ISceneNodeWriter)this).Write(sn, fileStream, tmpExt);
				// The stream must be closed before File.Delete, otherwise the open handle would
				// block the deletion.
				fileStream.Close();
				if (false == ret)
				{
					if (File.Exists(filename))
						File.Delete(filename);
				}
				return ret;
			}
			catch
			{
				if (null != fileStream)
					fileStream.Close();
				if (File.Exists(filename))
					File.Delete(filename);
			}
			return false;
		}

		bool ISceneNodeWriter.Write(ISceneNodeList sn, Stream file, string extension)
		{
			Data.SceneList = sn;
			Data.FileStream = file;
			return (0 != this.Run()) ? true : false;
		}

		/// <summary>
		/// Write a whole decendant part of the tree to file.
		/// </summary>
		bool ISceneNodeWriter.Write(ISceneNodeList snl, string filename)
		{
			if (null == snl)
				throw new BaseArgumentNullException("sn");

			if (null == filename || filename == String.Empty)
			{
				return false;
			}
			string tmpExt = Path.GetExtension(filename.ToLower());
			if (null == tmpExt || tmpExt == String.Empty)
			{
				return false;
			}
			Stream fileStream = null;
			try
			{
				fileStream = new FileStream(filename, FileMode.Create);
				bool ret = ((ISceneNodeWriter)this).Write(snl, fileStream, tmpExt);
				fileStream.Close();
				if (false == ret)
				{
					if (File.Exists(filename))
						File.Delete(filename);
				}
				return ret;
			}
			catch
			{
				if (null != fileStream)
					fileStream.Close();
				if (File.Exists(filename))
					File.Delete(filename);
			}
			return false;
		}

		AsyncIoSink ISceneNodeWriter.AsyncWrite()
		{
			return new AsyncIoSink((ISceneNodeWriter)this);
		}

		AsyncIoSink ISceneNodeWriter.AsyncWrite(AsyncIoData data)
		{
			this.Data = data;
			return new AsyncIoSink((ISceneNodeWriter)this);
		}
		#endregion

		#region Processor
		public override int Run()
		{
			// setup data, for example automatically
			ISceneNodeList snl = Data.SceneList;
			// When no list is given, the single Scene is wrapped into a one-element list. If Scene
			// is also null, the list holds one null, and CalculateLists skips it.
			if (null == snl)
			{
				snl = new SceneNodeList();
				snl.Add(Data.Scene);
			}
			Stream fileStream = Data.FileStream;

			// get sure the parameters are valid
			if (null == snl)
				throw new BaseArgumentNullException("sn");
			if (null == fileStream)
				throw new BaseArgumentNullException("file");

			// The start position is kept so a failed write can rewind the stream. Bytes already
			// written are not removed.
			long startPosition = fileStream.Position;

			// There are six overall steps: collect, nodes, lights, materials, textures and
			// previews/strings, then the final write. Each StepOverall below advances one of them.
			Data.OverallMaximum = 6;
			try
			{
				SceneNodeList nonVisualList;
				SceneNodeList lightList;
				MaterialList materials;
				TextureList textures;
				DictionaryEntryList dictionary;
				FileChunkList nonVisuals;

				// create lists for temporary storage
				nonVisualList = new SceneNodeList();
				lightList = new SceneNodeList();
				materials = new MaterialList();
				textures = new TextureList();
				dictionary = new DictionaryEntryList();
				nonVisuals = new FileChunkList();

				// calculate the chunck size for every chunck. graphic files are only read one time and stored in a list
				string tmpRootNodeName = this.rootObjectName;
				// Without an explicit name, the root takes the name of the node only when exactly
				// one node is written. With several nodes it stays empty.
				if (String.IsNullOrEmpty(tmpRootNodeName))
				{
					if (1 == snl.Count)
					{
						tmpRootNodeName = snl[0].Name;
					}
				}
				// add root node
				dictionary.Add(new DictionaryEntry { EntryGuid = this.rootObjectNameGUID, EntryValue = tmpRootNodeName });

				// traverse the tree recursively
				Data.CurrentMaximum = snl.Count;
				foreach (ISceneNode sn in snl)
				{
					CalculateLists(sn, nonVisualList, lightList, materials, textures, dictionary, nonVisuals);
					Data.Step();
					FireStatusTick(ThreadBaseState.Running);
				}
				Data.StepOverall();
				FireStatusTick(ThreadBaseState.Running);

				// now we now all the sizes and the data is stored in the list we can write the file
				using (BrivelinFile fc = new BrivelinFile())
				{
					fc.Header.Signature = BrivelinChunkIDs.CYG_CHUNK_ID_FILEHEAD;
					fc.Header.VersionHigh = 1;
					fc.Header.VersionLow = 0;
					// The counter chunk must come first, and its counts must match the number of
					// node, light, material and texture chunks added after it.
					fc.Chunks.Add(CygFile.CreateGeoHeadChunk(snl, nonVisualList.Count, lightList.Count, materials.Count, textures.Count, tmpRootNodeName, this.rootObjectNameGUID));

					// Write all node chunks
					Data.CurrentMaximum = nonVisualList.Count;
					for (int i = 0; i < nonVisualList.Count; i++)
					{
						FireStatusTick(ThreadBaseState.Running);
						fc.Chunks.Add(CygFile.CreateGeoDataChunk(nonVisualList[i]));
						Data.Step();
					}

					Data.StepOverall();
					Data.CurrentMaximum = lightList.Count;
					for (int i = 0; i < lightList.Count; i++)
					{
						FireStatusTick(ThreadBaseState.Running);
						// Write all lights
						fc.Chunks.Add(CygFile.CreateLightChunk(lightList[i] as ILightNode));
						Data.Step();
					}

					Data.StepOverall();
					FireStatusTick(ThreadBaseState.Running);

					Data.CurrentMaximum = materials.Count;
					// Write all materials
					for (int i = 0; i < materials.Count; i++)
					{
						FireStatusTick(ThreadBaseState.Running);
						fc.Chunks.Add(CygFile.CreateMaterialChunk(materials[i]));
						Data.Step();
					}

					Data.StepOverall();
					FireStatusTick(ThreadBaseState.Running);

					Data.CurrentMaximum = textures.Count;
					// Write all textures
					for (int i = 0; i < textures.Count; i++)
					{
						FireStatusTick(ThreadBaseState.Running);
						fc.Chunks.Add(CygFile.CreateTextureChunk(textures[i], FileEmbeddingType.Never));
						Data.Step();
					}

					// Each split list is assumed to be non-empty, since its first entry supplies
					// the locale of the whole string chunk.
					foreach (DictionaryEntryList del in Dictionary.SplitListByLocale(dictionary))
					{
						FileChunk chnk = BrivelinFile.CreateStringChunk(del[0].EntryCultureLCID, del);
						fc.Chunks.Add(chnk);
					}

					FileChunk ra = CygFile.CreateSnapPointChunk(nonVisualList, lightList);
					if (null != ra)
						fc.Chunks.Add(ra);

					// The option values are unboxed directly. If an entry is missing or has
					// another type, an exception is thrown and the whole write fails through the
					// outer catch.
					if ((bool)options[options.Properties[0].Key])
					{
						try
						{
							// Any failure while creating the preview is swallowed, so the file is
							// still written without a preview chunk.
							Bitmap tmp = SceneManager.CreatePreviewForObject(snl, (int)options[options.Properties[1].Key], (int)options[options.Properties[2].Key]);
							FileChunk c = BrivelinFile.CreatePreviewChunk(tmp, tmpRootNodeName);
							if (c != null) fc.Chunks.Add(c);
							tmp.Dispose();
						}
						catch { }
					}
					Data.StepOverall();
					FireStatusTick(ThreadBaseState.Running);

					Data.CurrentMaximum = nonVisuals.Count;
					// Write all other chuncks (poly/image infos)
					foreach (FileChunk chnk in nonVisuals)
					{
						fc.Chunks.Add(chnk);
						Data.Step();
					}

					fc.Write(fileStream);
				}
				Data.StepOverall();
				FireStatusTick(ThreadBaseState.Running);
				return 1;
			}
			catch
			{
				// Any failure rewinds the stream and reports 0. The Stopped tick in finally fires
				// on both success and failure.
				fileStream.Position = startPosition;
				return 0;
			}
			finally
			{
				FireStatusTick(ThreadBaseState.Stopped);
			}
		}

		private void CalculateLists(ISceneNode node, SceneNodeList nonVisualList, SceneNodeList lightList, MaterialList materials, TextureList textures, DictionaryEntryList dictionary, FileChunkList ncl)
		{
			if (null == node)
				return;
			// Invisible and internal nodes are skipped together with their whole subtree, so none
			// of their children are written.
			if (false == node.Visible)
				return;
			if (node.IsInternal)
				return;
			// A node goes into exactly one of the two lists: lights in one, everything else,
			// including geometry, in the other.
			if (node is ILightNode)
				lightList.Add(node);
			else
				nonVisualList.Add(node);

			// node: names
			dictionary.AddRange(Dictionary.GetEntries(node.NameGUID));

			IDisplayList idl = node.DisplayList;
			if (null != idl)
			{
				// material
				IMaterial m = idl.Material;
				if (null != m)
				{
					// Materials are deduplicated by IndexOf, so a shared material and its names
					// and textures are recorded only once.
					if (materials.IndexOf(m) < 0)
					{
						materials.Add(m);
						dictionary.AddRange(Dictionary.GetEntries(m.NameGUID));
						ITexture t;
						t = m.BaseTexture;
						if (null != t)
						{
							// Base textures and normal maps share one deduplicated list, so a
							// texture used in both roles is written once.
							if (textures.IndexOf(t) < 0)
								textures.Add(t);
						}
						t = m.NormalMap;
						if (null != t)
						{
							if (textures.IndexOf(t) < 0)
								textures.Add(t);
						}
					}
				}
			}

			// Add non visual chunks
			foreach (FileChunk fc in node.NonVisualChunks)
			{
				ncl.Add(fc);
			}

			// go to childs
			for (int i = 0; i < node.ChildCount; i++)
			{
				CalculateLists(node.GetChild(i), nonVisualList, lightList, materials, textures, dictionary, ncl);
			}
		}
		#endregion
	}
}
