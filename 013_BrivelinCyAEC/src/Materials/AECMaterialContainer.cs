using System;
using System.Collections;
using System.Runtime.Serialization;
using System.IO;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// AECMaterial class maintains material library used in AEC related applications.
	/// </summary>
	public class AECMaterialContainer : CollectionBase
	{
		#region internal classes
		internal class DataPack
		{
			public IMaterial	material;
			public Guid			textureGuid;
			public Guid			normalMapGuid;
			public Guid			stringGuid;
			public Guid			objectGuid;
		}

		internal class StrBuffer
		{
			ArrayList entryGuidBuffer;
			DictionaryEntryList	entrySplitBuffer;

			internal StrBuffer()
			{
				entryGuidBuffer		= new ArrayList();
				entrySplitBuffer	= null;
			}

			#region properties
			internal ArrayList EntryGuidBuffer
			{
				get
				{
					return entryGuidBuffer;
				}
			}

			internal DictionaryEntryList EntrySplitBuffer
			{
				get
				{
					return entrySplitBuffer;
				}
				set
				{
					entrySplitBuffer = value;
				}
			}
			#endregion

			#region public methods
			internal void Clear()
			{
				entryGuidBuffer.Clear();
				if(entrySplitBuffer != null)
					entrySplitBuffer.Clear();
			}

			internal void Translate()
			{
				foreach(DataPack pack in entryGuidBuffer)
				{
					if(pack == null)
						continue;

					if(null == pack.material)
						continue;

					if(pack.textureGuid != Guid.Empty)
					{
						ITexture texture = SceneManager.FindTexture(pack.textureGuid);
						if(texture != null)
							pack.material.BaseTexture = texture;
					}
					if(pack.normalMapGuid != Guid.Empty)
					{
						ITexture normalMap = SceneManager.FindTexture(pack.normalMapGuid);
						if(normalMap != null)
							pack.material.NormalMap = normalMap;
					}
					if(entrySplitBuffer != null)
					{
						foreach(Brivelin.PrilaZo.Globalization.DictionaryEntry entry in entrySplitBuffer)
						{
							if(entry.EntryGuid == pack.stringGuid)
								Dictionary.AddEntry(pack.material.NameGUID, entry.EntryValue, entry.EntryCultureLCID);
						}
					}
					SceneManager.AddMaterial(pack.material);
				}
			}
			#endregion
		}
		#endregion

		#region private fields
		private string filename;
		#endregion

		#region constructor
		/// <summary>
		/// Constructor.
		/// </summary>
		public AECMaterialContainer()
		{
		}
		#endregion

		#region collection apis
		/// <summary>
		/// Add element into the library.
		/// </summary>
		/// <param name="element">AECMaterialContainerElement instance.</param>
		public void Add(AECMaterialContainerElement element)
		{
			if(element == null)
				throw new BaseArgumentNullException("Argument element can not be null.");

			// check whether it's already existed.
			AECMaterialContainerElement find = FindElement(element.TypeFullName, element.SubType, element.MatID);
			if (null != find)
			{
				int index = IndexOf(find);
				if (0 <= index)
					List[index] = element;
			}
			else
				List.Add(element);
		}

		/// <summary>
		/// Add range elements into the library.
		/// </summary>
		/// <param name="elements">An array of AECMaterialContainerElement instances.</param>
		public void AddRange(AECMaterialContainerElement[] elements)
		{
			if(elements == null)
				throw new BaseArgumentNullException("Argument elements can not be null.");

			for (int i = 0; i < elements.Length; i++)
				Add(elements[i]);
		}

		/// <summary>
		/// Insert a element into the library at specified index.
		/// </summary>
		/// <param name="index">Integer value of the zero-base index.</param>
		/// <param name="element">AECMaterialContainerElement instance.</param>
		public void Insert(int index, AECMaterialContainerElement element)
		{
			if(element == null)
				throw new BaseArgumentNullException("Argument element can not be null.");

			List.Insert(index, element);
		}

		/// <summary>
		/// Determine whether the specified element instance existed or not.
		/// </summary>
		/// <param name="element">AECMaterialContainerElement instance.</param>
		/// <returns></returns>
		public bool Contains(AECMaterialContainerElement element)
		{
			if(element == null)
				throw new BaseArgumentNullException("Argument element can not be null.");

			return !(IndexOf(element) == -1);
		}

		/// <summary>
		/// Search index of the corresponding element.
		/// </summary>
		/// <param name="element">AECMaterialContainerElement instance.</param>
		/// <returns>The index if found, otherwise, -1 will be returned.</returns>
		public int IndexOf(AECMaterialContainerElement element)
		{
			if(element == null)
				throw new BaseArgumentNullException("Argument element can not be null.");

			for (int i = 0; i < Count; i++)
			{
				if (this[i] == element)
					return i;
			}
			return -1;
		}

		/// <summary>
		/// Remove the element from the library.
		/// </summary>
		/// <param name="element">AECMaterialContainerElement instance.</param>
		public void Remove(AECMaterialContainerElement element)
		{
			if(element == null)
				throw new BaseArgumentNullException("Argument element can not be null.");

			List.Remove(element);
		}
		#endregion

		#region public methods
		/// <summary>
		/// Find element with specified parameters.
		/// </summary>
		/// <param name="typeFullName">Full name of the type object.</param>
		/// <param name="subType">Subtype of the wall object.</param>
		/// <param name="matID">Material Identification defined inside of the type object.</param>
		/// <returns></returns>
		public AECMaterialContainerElement FindElement(string typeFullName, int subType, int matID)
		{
			foreach(AECMaterialContainerElement element in List)
			{
				if(string.Compare(element.TypeFullName, typeFullName, true) == 0)
				{
					if(element.SubType == subType)
					{
						if(element.MatID == matID)
						{
							// find the matching element.
							return element;
						}
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Read the library from the file. 
		/// </summary>
		/// <remarks>
		/// If the filename is not assigned, library will be stored at AppLogical folder, by default named "Material.umdb".
		/// </remarks>
		public void Read()
		{
			// assgin default file name.
			if(filename == null || filename.Length == 0)
				DefaultFileName();

			// file does not exist yet.
			if(System.IO.File.Exists(filename) == false)
				return;

			Clear();
			System.IO.Stream stream = null;
			try
			{
				stream = new FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
				AECMaterialContainer.StrBuffer strBuffer = new AECMaterialContainer.StrBuffer();
				using(BrivelinFile cygFile = new BrivelinFile())
				{
					if(cygFile.Read(stream) == false)
						throw new BaseException("Fail to read file.");

					// setup context for serialization manager.
					StreamingContext sc = Util.DefaultFormatter.Context;
					SerializationContext context = sc.Context as SerializationContext;
					context.CurrentLoader	= null;
					context.CurrentWriter	= null;
					context.FileVersionHigh	= cygFile.Header.VersionHigh;
					context.FileVersionLow	= cygFile.Header.VersionLow;
					foreach(FileChunk chunk in cygFile.Chunks)
					{
						if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_USERMATERIAL)
						{
							// load user material.
							System.IO.BinaryReader reader = chunk.OpenRead();

							string	typeName	= reader.ReadString();
							int		subtype		= reader.ReadInt32();
							int		matId		= reader.ReadInt32();
							int		length		= reader.ReadInt32();
							System.IO.MemoryStream memStream = new MemoryStream(reader.ReadBytes(length));
							AECMaterial material = (AECMaterial)Util.DefaultFormatter.Deserialize(memStream);
							memStream.Close();

							chunk.Close();
							if(material != null)
								Add(new AECMaterialContainerElement(typeName, subtype, matId, material));
						}
						else if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_MATERIAL)
						{
							// load material.
							AECMaterialContainer.DataPack pack = new AECMaterialContainer.DataPack();
							pack.material = CygFile.DecodeMaterialChunk(chunk,
								out pack.objectGuid,
								out pack.textureGuid,
								out pack.normalMapGuid,
								out pack.stringGuid,
								true);
							strBuffer.EntryGuidBuffer.Add(pack);
						}
						else if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_TEXTURE)
						{
							// load texture.
							ITexture texture = CygFile.DecodeTextureChunk(chunk);
							if(texture != null)
								SceneManager.AddTexture(texture);
						}
						else if(chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_STRINGS)
						{
							// load strings.
							DictionaryEntryList list = BrivelinFile.DecodeStringChunk(chunk);
							if(strBuffer.EntrySplitBuffer == null)
								strBuffer.EntrySplitBuffer = list;
							else
								strBuffer.EntrySplitBuffer.AddRange(list);
						}
					}
				}
				stream.Close();

				// translate ids to real objects.
				strBuffer.Translate();

				foreach(AECMaterialContainerElement element in List)
					element.Material.OnReconstructReferences();	// rebuild internal references.
			}
			catch (Exception e)
			{
				if(stream != null)
					stream.Close();
				Logging.Log(this, "CyAEC", e.ToString(), LoggingType.Error);
			}
		}

		/// <summary>
		/// Write the library and its components into the file.
		/// </summary>
		/// <remarks>
		/// If the filename is not assigned, library will be stored at AppLogical folder, by default named "Material.umdb".
		/// </remarks>
		public void Write()
		{
			// assgin default file name.
			if(filename == null || filename.Length == 0)
				DefaultFileName();

			if(System.IO.File.Exists(filename))
			{
				string backupfile = filename + CyConfig.DefaultBackupExtension;
				System.IO.File.Delete(backupfile);
				System.IO.File.Move(filename, backupfile);
			}

			System.IO.Stream stream = null;
			try
			{
				stream = new FileStream(filename, System.IO.FileMode.Create);
				using(BrivelinFile file = new BrivelinFile())
				{
					file.Header.Signature	= BrivelinChunkIDs.CYG_CHUNK_ID_UMDB_FILEHEAD;
					file.Header.VersionHigh	= 0;
					file.Header.VersionLow	= 1;

					// setup context for serialization manager.
					SerializationContext context = Util.DefaultFormatter.Context.Context as SerializationContext;
					context.CurrentLoader	= null;
					context.CurrentWriter	= null;
					context.FileVersionHigh	= file.Header.VersionHigh;
					context.FileVersionLow	= file.Header.VersionLow;

					FileChunk chunk = null;

					// collect referenced materials, textures and strings.
					MaterialList	materialList = new MaterialList();
					TextureList		textureList = new TextureList();
					DictionaryEntryList entryList = new DictionaryEntryList();
					foreach(AECMaterialContainerElement element in List)
					{
						// save element of material library.
						chunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_USERMATERIAL);
						System.IO.BinaryWriter writer = chunk.OpenWrite();
						writer.Write(element.TypeFullName);
						writer.Write(element.SubType);
						writer.Write(element.MatID);
						System.IO.MemoryStream	memStream = new MemoryStream();
						Util.DefaultFormatter.Serialize(memStream, element.Material);
						writer.Write((int)memStream.Length);
						writer.Write(memStream.GetBuffer(), 0, (int)memStream.Length);
						memStream.Close();
						chunk.Close();
						file.Chunks.Add(chunk);

						element.Material.CollectItems(materialList, textureList, entryList);
					}

					// save materials.
					for (int i = 0; i < materialList.Count; i++)
					{
						chunk = CygFile.CreateMaterialChunk(materialList[i]);
						if(chunk != null)
							file.Chunks.Add(chunk);
					}

					// save textures.
					for (int i = 0; i < textureList.Count; i++)
					{
						chunk = CygFile.CreateTextureChunk(textureList[i], FileEmbeddingType.Always);
						if(chunk != null)
							file.Chunks.Add(chunk);
					}

					// save strings.
					DictionaryEntryList[] splits = Dictionary.SplitListByLocale(entryList);
					if(splits != null)
					{
						for (int i = 0; i < splits.Length; i++)
						{
							DictionaryEntryList list = splits[i];
							chunk = BrivelinFile.CreateStringChunk(list[0].EntryCultureLCID, list);
							if(chunk != null)
								file.Chunks.Add(chunk);
						}
					}

					// save file.
					file.Write(stream);
				}
				stream.Close();
			}
			catch (Exception e)
			{
				if(stream != null)
					stream.Close();
				Logging.Log(this, "AEC Materials", e.ToString(), LoggingType.Error);
			}
		}
		#endregion

		#region public properties
		/// <summary>
		/// Get the AECMaterialContainerElement instance within the library.
		/// </summary>
		public virtual AECMaterialContainerElement this[int index]
		{
			get
			{
				return List[index] as AECMaterialContainerElement;
			}
		}

		/// <summary>
		/// Get the Material instance within the library.
		/// </summary>
		public virtual AECMaterial this[string typeFullName, int subType, int matID]
		{
			get
			{
				foreach(AECMaterialContainerElement element in List)
				{
					if(string.Compare(element.TypeFullName, typeFullName, true) == 0)
					{
						if(element.SubType == subType)
						{
							if(element.MatID == matID)
								return element.Material;
						}
					}
				}
				return null;
			}
		}
		#endregion

		#region private methods
		private void DefaultFileName()
		{
			string local = GlobalConfig.GetLocalStoragePath(true);
			filename = System.IO.Path.Combine(local, ResourceHelper.GetString("Material.umdb"));
		}
		#endregion
	}
}
