/*
 * Loads a scene graph from a chunked Brivelin file, read from a local path, a network path or an
 * open stream, either synchronously or as an async worker through Data. The path overload buffers
 * or opens the source and hands the stream to the private Load. That method works in phases. It
 * first walks every chunk, collecting materials, textures, geometry nodes, lights, snap points,
 * strings and unknown chunks into a FileContents. It then links textures into materials, resolves
 * node parents, materials, snap points and localized names by GUID, and finally returns either the
 * single root node or a new group node that holds all roots. Each failure inside the loaders ends
 * in a null result rather than an exception.
 */
using System;
using System.IO;
using System.Text;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Threading;
using Brivelin.MeltaBex.SceneGraph;

namespace Brivelin.MeltaBex.Files
{
	/// <summary>
    /// Is a Loader for files, that use the Brivelin file format.
	/// </summary>
	public class CygSceneNodeLoader: AsyncIoBase, ISceneNodeLoader, ILoader, ILoaderPreviewProvider, IBrivelinLoader
	{
		/// <summary>
		/// One description is registered, matching the size the list is created with.
		/// </summary>
		private FileTypeDescriptionList m_SupportedFileTypes;

		public CygSceneNodeLoader()
		{
			m_SupportedFileTypes = new FileTypeDescriptionList(1);
			m_SupportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString(StaticKeys.FileTypeDescriptionCygAllInOne),
				StaticKeys.FileExtensionCygAllInOne, "c1obj"));
		}

		#region ILoader Members

		string ILoader.Name
		{
			get { return "Brivelin AllInOne File Loader"; }
		}

		FileTypeDescriptionList ILoader.SupportedFileTypes
		{
			get { return m_SupportedFileTypes; }
		}

		#endregion ILoader Members

		#region IBrivelinLoader Members

		public FourCC Signature
		{
			get { return BrivelinChunkIDs.CYG_CHUNK_ID_FILEHEAD; }
		}

		public int VersionHigh
		{
			get { return 1; }
		}

		public int VersionLow
		{
			get { return 0; }
		}

	#endregion IBrivelinLoader Memebers

	#region ILoaderPreviewProvider Members

		public PreviewInfo CreatePreviewInfo(string file)
		{
			return BrivelinFile.CreatePreviewInfo(file, CyFileType.Object);
		}

	#endregion ILoaderPreviewProvider Members

		#region ISceneNodeLoader Members

		bool ISceneNodeLoader.AsynchronousSupport
		{
			get { return true; }
		}

		ISceneNode ISceneNodeLoader.Load(string file)
		{
			Stream DS = null;

			try
			{
				// A network file is copied whole into a MemoryStream because the chunk reader
				// needs a stream that can seek and report its Length. A local file is opened
				// directly with shared read access.
				if (PathListItem.IsNetworkPath(file))
				{
					System.Net.WebRequest WR;

					WR = System.Net.WebRequest.Create(file);
					// The timeout is in milliseconds, so a server that does not answer within two
					// seconds makes GetResponse throw, and the catch below returns null.
					WR.Timeout = 2000;
					using (System.Net.WebResponse WRES = WR.GetResponse())
					{
					DS = new MemoryStream();
					Stream src = WRES.GetResponseStream();
					byte[] buf = new byte[4096];
					int r;
					// The copy ends when Read returns 0 at the end of the response. The
					// zero-length Write on that last pass adds nothing.
					while (true)
					{
						r = src.Read(buf, 0, 4096);
						DS.Write(buf, 0, r);
						if (r <= 0)
							break;
					}
					src.Close();
					}
					// The stream is rewound so that the loader below reads from the first byte
					// rather than from the end left by the copy.
					long pos = DS.Seek(0, SeekOrigin.Begin);
				}
				else
				{
					// A missing local file yields null instead of an exception, the same result as
					// a failed load.
					if (!File.Exists(file))
						return null;
					DS = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read);
				}

				// This stream is passed in explicitly, so the private Load does not count it as
				// its own. This method therefore closes it on both the success and the failure
				// path.
				ISceneNode N = ((ISceneNodeLoader)this).Load(DS);

				DS.Close();

				return N;
			}
			catch
			{
				if (DS != null)
					DS.Close();
				return null;
			}
		}

		AsyncIoSink ISceneNodeLoader.AsyncLoad()
		{
			return new AsyncIoSink(this);
		}

		/// <summary>
		/// The data set here is the shared state that Run and the private Load read later, so it
		/// must be assigned before the sink starts the worker.
		/// </summary>
		AsyncIoSink ISceneNodeLoader.AsyncLoad(AsyncIoData data)
		{
			Data = data;
			return new AsyncIoSink(this);
		}

		ISceneNode ISceneNodeLoader.Load(Stream stream)
        {
            return Load(stream, false);
        }

        #endregion ISceneNodeLoader Members

        #region AsyncWorker Members

        /// <summary>
        /// The loaded node is not returned here. The private Load stores it in Data.Scene, which is
        /// where async callers find the result. The return value 0 is fixed.
        /// </summary>
        public override int Run()
        {
			ISceneNode CO = Load(Data.FileStream, true);
			return 0;
        }

        #endregion AsyncWorker Members

		/// <summary>
		/// The fields must be read in exactly the order the writer stored them. Any read past the
		/// chunk's end, or any other exception, makes this method return false, and the chunk is
		/// closed either way.
		/// </summary>
		private bool DecodeGeometryHeaderChunk(FileChunk chunk, FileContents CO)
		{
			try
			{
				BinaryReader br = chunk.OpenRead();

				try
				{
					CO.Name = new Guid(br.ReadBytes(16));
					CO.Comment = br.ReadString();
					CO.CreationTicks = br.ReadUInt32();
					CO.MaterialCount = br.ReadUInt16();
					CO.TextureCount = br.ReadUInt16();
					CO.GeometryDroleCount = br.ReadUInt16();
					CO.LightCount = br.ReadUInt16();
					// The stored counts only size the arrays. They are reset to zero straight
					// after, so that they serve as fill indices for the data chunks that follow.
					// For example, a header with 3 materials gives an array of 3 slots and a
					// MaterialCount of 0 until material chunks arrive.
					CO.Materials = new BdmMaterial[CO.MaterialCount];
					CO.Textures = new BdmTexture[CO.TextureCount];
					CO.Geometries = new BdmGeometryDrole[CO.GeometryDroleCount];
					CO.Lights = new BdmGeometryDrole[CO.LightCount];
					CO.MaterialCount = 0;
					CO.TextureCount = 0;
					CO.GeometryDroleCount = 0;
					CO.LightCount = 0;
					CO.BoundingBox = new BoundingBox();
					// The six doubles are passed straight to AddBox in file order.
					CO.BoundingBox.AddBox(br.ReadDouble(), br.ReadDouble(), br.ReadDouble(), br.ReadDouble(), br.ReadDouble(), br.ReadDouble());

					CO.RelativeTransform = new Matrix4();
					for (int i = 0; i < 16; i++)
						CO.RelativeTransform[i] = (double)br.ReadDouble();
					CO.DefaultZ = br.ReadDouble();
					CO.DefaultDropMode = (StaticKeys.SNDM)br.ReadUInt32();
				}
				finally
				{
					chunk.Close();
				}

				return true;
			}
			catch
			{
				return false;
			}
		}
		
		/// <summary>
		/// When stream is null, the file named in Data is opened, and LoadFromFile marks that this
		/// method owns the stream and must close it. A stream passed in by the caller is left open.
		/// On failure its position is restored to pos.
		/// </summary>
		private ISceneNode Load(Stream stream, bool synchronous)
		{
			bool LoadFromFile = false;

			if (stream == null)
			{
				stream = new FileStream(Data.FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
				LoadFromFile = !(stream == null);
			}

			if (stream == null)
                throw new BaseArgumentNullException(ResourceHelper.GetString(StaticKeys.GI_EXN_STREAM_NOT_NULLABLE));
			long pos = stream.Position;

			try
			{
				FileContents CO = new FileContents();
                // Four overall steps match the four StepOverall calls on the success path: after
                // the chunk pass, after materials, after geometry nodes, and in finally.
                // CurrentMaximum is first the byte length and later the material count.
                Data.OverallMaximum = 4;
                Data.CurrentMaximum = (int)stream.Length;

				using (BrivelinFile CF = new BrivelinFile())
				{
					if (!CF.Read(stream))
						throw new Exception(ResourceHelper.GetString(StaticKeys.GI_LD_CYG_ERR));

                    CO.VersionHigh = (byte)CF.Header.VersionHigh;
                    CO.VersionLow = (byte)CF.Header.VersionLow;

					foreach (FileChunk chunk in CF.Chunks)
					{
                        Data.Step();
						FireStatusTick(ThreadBaseState.Working);

                        // The header chunk must come before any data chunk because it allocates
                        // the arrays. If a data chunk comes first, it indexes a null array. If
                        // there are more data chunks than the header counted, it indexes past the
                        // end. Both cases end in the catch and a null result.
                        if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_GEOHEAD)
                        {
							if (!DecodeGeometryHeaderChunk(chunk, CO))
                                throw new Exception(ResourceHelper.GetString(StaticKeys.GI_LD_CYG_ERR));
                        }
                        else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_GEODATA)
                        {
                            CO.Geometries[CO.GeometryDroleCount].SceneNode = CygFile.DecodeGeoDataChunk(chunk,
                                    out CO.Geometries[CO.GeometryDroleCount].GeometryDrole,
                                    out CO.Geometries[CO.GeometryDroleCount].Parent,
                                    out CO.Geometries[CO.GeometryDroleCount].Namespace,
                                    out CO.Geometries[CO.GeometryDroleCount].Material, false);
                            if (CO.Geometries[CO.GeometryDroleCount].SceneNode == null)
                                throw new Exception(ResourceHelper.GetString(StaticKeys.GI_LD_CYG_ERR));
                            // The index only advances after a successful decode, so a failed
                            // geometry throws instead of leaving a gap.
                            CO.GeometryDroleCount++;
                        }
                        else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_LIGHT)
                        {
                            CO.Lights[CO.LightCount].SceneNode = CygFile.DecodeLightChunk(chunk, out CO.Lights[CO.LightCount].GeometryDrole, out CO.Lights[CO.LightCount].Namespace, out CO.Lights[CO.LightCount].Parent, false);
                            if (CO.Lights[CO.LightCount].SceneNode == null)
                                throw new Exception(ResourceHelper.GetString(StaticKeys.GI_LD_CYG_ERR));
                            CO.LightCount++;
                        }
                        else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_MATERIAL)
                        {
                            CO.Materials[CO.MaterialCount].Material = CygFile.DecodeMaterialChunk(chunk, out CO.Materials[CO.MaterialCount].Parent, out CO.Materials[CO.MaterialCount].BaseTextureGUID, out CO.Materials[CO.MaterialCount].NormalMapGUID, out CO.Materials[CO.MaterialCount].NameGUID, false);
							if (CO.Materials[CO.MaterialCount].Material == null)
                                throw new Exception(ResourceHelper.GetString(StaticKeys.GI_LD_CYG_ERR));
                            CO.MaterialCount++;
                        }
                        else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_TEXTURE)
                        {
                            CO.Textures[CO.TextureCount].Texture = CygFile.DecodeTextureChunk(chunk, out CO.Textures[CO.TextureCount].GUID, false);
							// A texture that fails to decode is skipped rather than treated as an
							// error. Its slot is overwritten by the next texture chunk.
							if (CO.Textures[CO.TextureCount].Texture != null)
                                CO.TextureCount++;
						}
                        else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_SNAPPOINTS)
                        {
                            // The count passed in is the number of geometry nodes and lights
                            // decoded so far. This only covers all nodes when the snap point chunk
                            // follows them.
                            CO.SnapPoints = CygFile.DecodeSnapPointChunk(chunk, (int)(CO.GeometryDroleCount + CO.LightCount), out CO.SnapPointsGUIDs);
                        }
                        else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_STRINGS)
                        {
                            // Several string chunks are merged into one list, which later supplies
                            // localized names for materials and nodes.
                            DictionaryEntryList DictEntries = BrivelinFile.DecodeStringChunk(chunk);
							if (CO.DictEntries == null)
                                CO.DictEntries = DictEntries;
							else
								CO.DictEntries.AddRange(DictEntries);
                        }
                        else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_PREVIEW)
                        {
                            // throw it away, because it is not possible to load it here.
                        }
                        else
                        {
							// Each unrecognized chunk is cloned and kept, and later attached to
							// the returned root so that it survives a load and save round trip.
							if (CO.NonVisualChunks == null)
                                CO.NonVisualChunks = new FileChunkList();
                            CO.NonVisualChunks.Add((FileChunk)chunk.Clone());
                        }
					}
				}

                Data.StepOverall();
 
                Data.CurrentMaximum = (int)CO.MaterialCount;
                // Texture references are resolved by GUID against the textures decoded
                // successfully, and the first match wins. An empty GUID means no texture, and an
                // unmatched GUID leaves the material's texture as the decoder set it.
                for (int i = 0; i < (int)CO.MaterialCount; i++)
                {
                    Data.Step();
                    FireStatusTick(ThreadBaseState.Working);

                    if (CO.Materials[i].BaseTextureGUID != Guid.Empty)
                    {
                        for (int j = 0; j < (int)CO.TextureCount; j++)
                        {
                            if (CO.Textures[j].GUID == CO.Materials[i].BaseTextureGUID)
                            {
                                CO.Materials[i].Material.BaseTexture = CO.Textures[j].Texture;
                                break;
                            }
                        }
                    }

                    if (CO.Materials[i].NormalMapGUID != Guid.Empty)
                    {
                        for (int j = 0; j < (int)CO.TextureCount; j++)
                        {
                            if (CO.Textures[j].GUID == CO.Materials[i].NormalMapGUID)
                            {
                                CO.Materials[i].Material.NormalMap = CO.Textures[j].Texture;
                                break;
                            }
                        }
                    }

					if (CO.DictEntries != null)
					{
						foreach (DictionaryEntry DE in CO.DictEntries)
						{
							// Localized names are matched using the GUID stored in the file, but
							// registered under the material's own NameGUID, once for each matching
							// culture entry.
							if (DE.EntryGuid == CO.Materials[i].NameGUID)
								Dictionary.AddEntry(CO.Materials[i].Material.NameGUID, DE.EntryValue, DE.EntryCultureLCID);
						}
					}
                }

                Data.StepOverall();

                for (int i = 0; i < CO.GeometryDroleCount; i++)
                {
                    FireStatusTick(ThreadBaseState.Working);

                    ISceneNode n = CO.Geometries[i].SceneNode;
                    Guid ParentGUID = CO.Geometries[i].Parent;
                    bool foundParent = false;

                    // A parent is looked up among the other geometry nodes first and then among
                    // the lights. A node whose parent GUID matches neither becomes a root
                    // candidate with a null parent.
                    for (int j = 0; j < CO.GeometryDroleCount; j++)
                    {
                        if (i != j)
                        {
                            if (ParentGUID == CO.Geometries[j].GeometryDrole)
                            {
                                n.Parent = CO.Geometries[j].SceneNode;
                                foundParent = true;
                                break;
                            }
                        }
                    }

                    if (!foundParent)
                    {
                        for (int j = 0; j < (int)CO.LightCount; j++)
                        {
                            if (ParentGUID == CO.Lights[j].GeometryDrole)
                            {
                                n.Parent = CO.Lights[j].SceneNode;
                                foundParent = true;
                                break;
                            }
                        }
                    }

                    if (!foundParent)
                    {
                        n.Parent = null;
                    }

					// A material is only assigned when the node has a display list and names a
					// material. A material GUID that matches no decoded material falls back to the
					// scene manager's default.
					if (CO.Geometries[i].Material != Guid.Empty)
					{
						IDisplayList DL = n.DisplayList;
						if (DL != null)
						{
							foundParent = false;
							for (int j = 0; j < (int)CO.MaterialCount; j++)
							{
								if (CO.Geometries[i].Material == CO.Materials[j].Parent)
								{
									DL.Material = CO.Materials[j].Material;
									foundParent = true;
									break;
								}
							}

							if (!foundParent)
								DL.Material = SceneManager.DefaultMaterial;
						}
					}

					// The stored lists replace the points the node made itself (a box's corners): the
					// writer stores all of a node's snap points, and none for a node that had none.
					n.SnapPoints.Clear();
					if (CO.SnapPoints != null)
					{
						// The snap point arrays are aligned by index. SnapPointsGUIDs[j] names the
						// node that owns SnapPoints[j], and every slot whose GUID equals this
						// node's is appended.
						for (int j = 0; j < (int)(CO.GeometryDroleCount + CO.LightCount); j++)
						{
							if (CO.SnapPointsGUIDs[j] == CO.Geometries[i].GeometryDrole && CO.SnapPoints[j] != null)
							{
								foreach (Vector3 sp in CO.SnapPoints[j])
								{
									n.SnapPoints.Add(sp);
								}
							}
						}
					}

					if (CO.DictEntries != null)
					{
						foreach (DictionaryEntry DE in CO.DictEntries)
						{
							// Node names come from the dictionary entries whose GUID equals the
							// node's Namespace, registered under the node's own NameGUID.
							if (DE.EntryGuid == CO.Geometries[i].Namespace)
								Dictionary.AddEntry(CO.Geometries[i].SceneNode.NameGUID, DE.EntryValue, DE.EntryCultureLCID);
						}
					}
				}			// finished scenenodes loading.

				Data.StepOverall();

				// Lights take the same parent, snap point and name steps as geometry nodes, but
				// get no material. Their snap point list is not cleared first.
				for (int i = 0; i < (int)CO.LightCount; i++)
				{
					FireStatusTick(ThreadBaseState.Working);

					ISceneNode n = CO.Lights[i].SceneNode;
					Guid ParentGUID = CO.Lights[i].Parent;
					bool foundParent = false;

					for (int j = 0; j < CO.GeometryDroleCount; j++)
					{
						if (ParentGUID == CO.Geometries[j].GeometryDrole)
						{
							n.Parent = CO.Geometries[j].SceneNode;
							foundParent = true;
							break;
						}
					}

					if (!foundParent)
					{
						for (int j = 0; j < (int)CO.LightCount; j++)
						{
							if (ParentGUID == CO.Lights[j].GeometryDrole)
							{
								n.Parent = CO.Lights[j].SceneNode;
								foundParent = true;
								break;
							}
						}
					}

					if (!foundParent)
					{
						n.Parent = null;
					}

					if (CO.SnapPoints != null)
					{
						for (int j = 0; j < (int)(CO.GeometryDroleCount + CO.LightCount); j++)
						{
							if (CO.SnapPointsGUIDs[j] == CO.Lights[i].GeometryDrole && CO.SnapPoints[j] != null)
							{
								foreach (Vector3 sp in CO.SnapPoints[j])
								{
									n.SnapPoints.Add(sp);
								}
							}
						}
					}

					if (CO.DictEntries != null)
					{
						foreach (DictionaryEntry DE in CO.DictEntries)
						{
							if (DE.EntryGuid == CO.Lights[i].Namespace)
								Dictionary.AddEntry(CO.Lights[i].SceneNode.NameGUID, DE.EntryValue, DE.EntryCultureLCID);
						}
					}
				}			// finished lights loading

				// Length is the count from the header, not the number of nodes filled in. A file
				// that declares no geometry gives null, even if it contains lights.
				if (CO.Geometries == null || CO.Geometries.Length == 0)
				{
					if (LoadFromFile)
						stream.Close();
				
					return null;
				}

				int root_count_tmp = 0;
				int root_idx = 0;
				// Only geometry nodes are counted as roots, and root_idx keeps the last root
				// found. Zero roots means every node has a parent, which the code treats as a
				// broken file.
				for (int i = 0; i < (int)CO.GeometryDroleCount; i++)
				{
					if (CO.Geometries[i].SceneNode.Parent == null)
					{
						root_count_tmp++;
						root_idx = i;
					}
				}

				if (root_count_tmp == 0)
					throw new Exception(ResourceHelper.GetString(StaticKeys.GI_LD_CYG_ERR));

				// With a single root the scene is returned without a wrapping group node.
				// Placement defaults are applied to that root.
				if (root_count_tmp == 1)
				{
					CO.Geometries[root_idx].SceneNode.DefaultZ = CO.DefaultZ;
					// The drop-mode flags are tested in priority order Fixed, OnFloor, OnCeiling,
					// NoDrop. For example, a value with both Fixed and OnFloor set gives
					// DropMode.Fixed. With no flags set, the node keeps its current drop mode.
					if ((CO.DefaultDropMode & StaticKeys.SNDM.Fixed) == StaticKeys.SNDM.Fixed)
						CO.Geometries[root_idx].SceneNode.DropMode = DropMode.Fixed;
					else if ((CO.DefaultDropMode & StaticKeys.SNDM.OnFloor) == StaticKeys.SNDM.OnFloor)
						CO.Geometries[root_idx].SceneNode.DropMode = DropMode.Floor;
					else if ((CO.DefaultDropMode & StaticKeys.SNDM.OnCeiling) == StaticKeys.SNDM.OnCeiling)
						CO.Geometries[root_idx].SceneNode.DropMode = DropMode.Ceiling;
					else if ((CO.DefaultDropMode & StaticKeys.SNDM.NoDrop) == StaticKeys.SNDM.NoDrop)
						CO.Geometries[root_idx].SceneNode.DropMode = DropMode.None;

					if (CO.NonVisualChunks != null)
					{
						foreach (FileChunk fc in CO.NonVisualChunks)
						{
							CO.Geometries[root_idx].SceneNode.NonVisualChunks.Add((FileChunk)fc.Clone());
						}
					}

					if (LoadFromFile)
						stream.Close();

					Data.Scene = CO.Geometries[root_idx].SceneNode;
					return Data.Scene;
				}

                // With two or more roots, a new group node adopts each of them and takes the
                // default Z, the header's comment as its name, the drop mode and the unknown
                // chunks.
                IGroupNode RootNode = SceneManager.CreateGroupNode();
				for (int i = 0; i < CO.GeometryDroleCount; i++)
				{
                    if (CO.Geometries[i].SceneNode.Parent == null)
                    {
                        CO.Geometries[i].SceneNode.Parent = RootNode;
                    }
				}
				RootNode.DefaultZ = CO.DefaultZ;
				RootNode.Name = CO.Comment;
				if ((CO.DefaultDropMode & StaticKeys.SNDM.Fixed) == StaticKeys.SNDM.Fixed)
					RootNode.DropMode = DropMode.Fixed;
				else if ((CO.DefaultDropMode & StaticKeys.SNDM.OnFloor) == StaticKeys.SNDM.OnFloor)
					RootNode.DropMode = DropMode.Floor;
				else if ((CO.DefaultDropMode & StaticKeys.SNDM.OnCeiling) == StaticKeys.SNDM.OnCeiling)
					RootNode.DropMode = DropMode.Ceiling;
				else if ((CO.DefaultDropMode & StaticKeys.SNDM.NoDrop) == StaticKeys.SNDM.NoDrop)
					RootNode.DropMode = DropMode.None;

				if (CO.NonVisualChunks != null)
				{
					foreach (FileChunk fc in CO.NonVisualChunks)
					{
						RootNode.NonVisualChunks.Add((FileChunk)fc.Clone());
					}
				}

                if (LoadFromFile)
                    stream.Close();

                Data.Scene = RootNode;
				return Data.Scene;
			}
			catch
			{
                // Only a stream this method opened is closed. A caller's stream is rewound to
                // where it was, so the caller can still use it.
                if (LoadFromFile)
                    stream.Close();
                else
                    stream.Position = pos;

                return null;
			}
			finally
			{
                // This runs on every exit, including the early null return and failures, so
                // listeners always receive a Finished tick.
                Data.StepOverall();
                FireStatusTick(ThreadBaseState.Finished);
			}
		}


		/// <summary>
		/// This holds everything decoded from the chunks until the linking phases run. Each count
		/// is first the size from the header and then the number of slots filled.
		/// </summary>
		private class FileContents
		{
			public byte VersionHigh = 0x00;
			public byte VersionLow = 0x00;

			public Guid Name = Guid.Empty;
			public String Comment = "";
			public UInt32 CreationTicks;
			public UInt32 MaterialCount;
			public BdmMaterial[] Materials;
			public UInt32 TextureCount;

			public BdmTexture[] Textures;
			public UInt32 GeometryDroleCount;
			public BdmGeometryDrole[] Geometries;
			public UInt32 LightCount;
			public BdmGeometryDrole[] Lights;

			public BoundingBox BoundingBox;
			public Matrix4 RelativeTransform;
			public double DefaultZ;
			public StaticKeys.SNDM DefaultDropMode;

			public Vector3List[] SnapPoints;
			public Guid[] SnapPointsGUIDs;

			public DictionaryEntryList DictEntries;

			public FileChunkList NonVisualChunks = null;
		}


		private struct BdmMaterial
		{
			public IMaterial Material;
			/// <summary>
			/// The GUID that geometry nodes name in their Material field to select this material.
			/// </summary>
			public Guid Parent;
			public Guid BaseTextureGUID;
			public Guid NormalMapGUID;
            public Guid NameGUID;
		}

		private struct BdmTexture
		{
			public ITexture Texture;
			public Guid GUID;
		}

		private struct BdmGeometryDrole
		{
			public ISceneNode SceneNode;
			/// <summary>
			/// The node's own identifier. Parent GUIDs and snap point owner GUIDs are matched
			/// against it.
			/// </summary>
			public Guid GeometryDrole;
			public Guid Parent;
			public Guid Material;
            /// <summary>
            /// Matched against the string chunk entries to find the node's localized names.
            /// </summary>
            public Guid Namespace;
		}

	}   // class CygSceneNodeLoader
}
