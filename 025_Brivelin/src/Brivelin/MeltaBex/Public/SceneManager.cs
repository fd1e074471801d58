/*
 * Keeps process-wide registries of materials, textures, scene nodes, renderers and scene graphs,
 * and of the factories that create each kind, all in static fields shared by every caller. A
 * Create call finds a factory by case-insensitive name, asks it for an object and records the
 * result, keyed by GUID for materials, textures and nodes or appended to a list for renderers and
 * graphs. Load and Write calls pick a loader or writer from IOManager's registry by extension.
 * Removal is gated by reference counts, LockDispose flags, internal flags and scene-graph
 * membership. StartupInitialize must run first, since it installs the built-in factories, I/O
 * handlers and the four internal materials that material removal compares against.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Win32;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Files;
using Brivelin.Preview;
using GLRenderer = Brivelin.MeltaBex.Public.IRendererImage;

namespace Brivelin.MeltaBex.Public
{
	/// <summary>
	/// Sealed with a private constructor, so the class is never instantiated and all state lives in
	/// the static fields below.
	/// </summary>
	public sealed class SceneManager
	{
		/// <summary>
		/// Win32 critical section behind GetRenderLock/ReleaseRenderLock; it is created lazily on
		/// the first GetRenderLock call, and the flag below records whether that has happened.
		/// </summary>
		private static Kernel32Api.CRITICAL_SECTION _renderLock;
		private static bool _renderLockUninitialized = true;

		/// <summary>
		/// Set only at the end of StartupInitialize, after every step there has succeeded, so later
		/// calls return early instead of adding the built-in factories a second time.
		/// </summary>
		private static bool _initialized = false;

		/// <summary>
		/// Keyed by each material's GUID; when a material's GUID changes, OnMaterialGuidChanged
		/// must re-key it or lookups by the new GUID miss.
		/// </summary>
		private static readonly MaterialDictionary _materials = new MaterialDictionary();
		private static readonly MaterialFactoryList _materialFactories = new MaterialFactoryList();
		/// <summary>
		/// The four internal materials stay null until StartupInitialize; IsInternalMaterial reads
		/// their GUIDs, so material removal relies on startup having run.
		/// </summary>
		private static IMaterial _defaultMaterial = null;
		private static IMaterial _selectionMaterial = null;
		private static IMaterial _transparentMaterial = null;
		private static IMaterial _highlightMaterial = null;

		private static readonly TextureDictionary _textures = new TextureDictionary();
		private static readonly TextureFactoryList _textureFactories = new TextureFactoryList();

		private static readonly SceneNodeDictionary _sceneNodes = new SceneNodeDictionary();
		private static readonly SceneNodeFactoryList _sceneNodeFactories = new SceneNodeFactoryList();

		private static readonly RendererList _renderers = new RendererList();
		private static readonly RendererFactoryList _rendererFactories = new RendererFactoryList();

		private static readonly SceneGraphList _sceneGraphs = new SceneGraphList();

		private SceneManager()
		{
		}

		public static IMaterial DefaultMaterial { get { return _defaultMaterial; } }
		public static IMaterial SelectionMaterial { get { return _selectionMaterial; } }
		public static IMaterial TransparentMaterial { get { return _transparentMaterial; } }
		public static IMaterial HighlightMaterial { get { return _highlightMaterial; } }

		/// <summary>
		/// Each call wraps the live list in a new read-only view, so callers can't add or remove
		/// renderers directly and must go through CreateRenderer and DisposeRenderer.
		/// </summary>
		public static RendererList Renderers { get { return RendererList.ReadOnly(_renderers); } }
		public static SceneGraphList SceneGraphs { get { return SceneGraphList.ReadOnly(_sceneGraphs); } }

		#region ---- MATERIALS ----

		/// <summary>
		/// Linear, case-insensitive scan that returns the first match and skips null entries; since
		/// registration refuses duplicate names, at most one factory can match, e.g. "groupnode"
		/// finds a factory named "GroupNode".
		/// </summary>
		public static IMaterialFactory FindMaterialFactory(string factoryName)
		{
			try
			{
				foreach (IMaterialFactory factory in _materialFactories)
				{
					if ((factory != null) && (string.Compare(factory.Name, factoryName, true) == 0))
					{
						return factory;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// A null factory throws inside the try and is only logged, and a name already taken
		/// (ignoring case) is dropped silently, so the first factory registered under a name wins.
		/// </summary>
		public static void RegisterMaterialFactory(IMaterialFactory factory)
		{
			try
			{
				if (factory == null)
				{
					throw new BaseArgumentNullException("");
				}
				if (FindMaterialFactory(factory.Name) != null)
				{
					return;
				}
				_materialFactories.Add(factory);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Null or empty names throw inside the try and come back as null, so a null result means
		/// either an invalid name or no such factory.
		/// </summary>
		public static IMaterialFactory UnregisterMaterialFactory(string factoryName)
		{
			try
			{
				if ((factoryName == null) || (factoryName == string.Empty))
				{
					throw new BaseArgumentNullException("");
				}
				IMaterialFactory factory = FindMaterialFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				_materialFactories.Remove(factory);
				return factory;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// The new material is recorded under its GUID before it is returned; any failure from the
		/// factory or the registry ends in the catch and yields null.
		/// </summary>
		public static IMaterial CreateMaterial(string factoryName)
		{
			try
			{
				IMaterialFactory factory = FindMaterialFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				IMaterial mat = factory.CreateMaterial();
				if (mat == null)
				{
					return null;
				}
				_materials.Add(mat.GUID, mat);
				return mat;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Goes through CreateMaterial, so a material made here is registered just like one from a
		/// named factory.
		/// </summary>
		public static IMaterial CreateBaseMaterial()
		{
			try
			{
				return CreateMaterial(A.LN.L(239037));
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// A relative name is first resolved against the material file type's default paths, and
		/// the loader is then chosen by the resolved name's extension; the loaded material is not
		/// added to _materials here.
		/// </summary>
		public static IMaterial LoadMaterial(string fileName)
		{
			try
			{
				if (PathListItem.IsRelativePath(fileName))
				{
					fileName = IOManager.IORegistry[CyFileType.Material].DefaultPaths.GetAbsolutePath(fileName);
				}
				IMaterialLoader loader = IOManager.IORegistry[CyFileType.Material].FindLoaderByExtension(fileName) as IMaterialLoader;
				if (loader == null)
				{
					return null;
				}
				return loader.Load(fileName);
			}
			catch
			{
				return null;
			}
		}

		public static IMaterial LoadMaterial(Stream inStream, string ext)
		{
			try
			{
				IMaterialLoader loader = IOManager.IORegistry[CyFileType.Material].FindLoaderByExtension("" + ext) as IMaterialLoader;
				if (loader == null)
				{
					return null;
				}
				return loader.Load(inStream);
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// The writer is chosen by the extension of fileName as given, with no relative-path
		/// resolution, and a missing writer gives false rather than an exception.
		/// </summary>
		public static bool WriteMaterial(IMaterial mat, string fileName)
		{
			try
			{
				IMaterialWriter writer = IOManager.IORegistry[CyFileType.Material].FindWriterByExtension(fileName) as IMaterialWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(mat, fileName);
			}
			catch
			{
				return false;
			}
		}

		public static bool WriteMaterial(IMaterial mat, Stream inStream, string ext)
		{
			try
			{
				IMaterialWriter writer = IOManager.IORegistry[CyFileType.Material].FindWriterByExtension("" + ext) as IMaterialWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(mat, inStream);
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Adding a material whose GUID is already registered does nothing, so repeated calls are
		/// harmless.
		/// </summary>
		public static void AddMaterial(IMaterial theMat)
		{
			try
			{
				if (theMat == null)
				{
					throw new BaseArgumentNullException("");
				}
				if (_materials.ContainsKey(theMat.GUID))
				{
					return;
				}
				_materials.Add(theMat.GUID, theMat);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Only decrements the reference count; the material stays registered until RemoveMaterial
		/// or DisposeAllMaterials finds the count at zero or below. Example: a material used twice
		/// has count 2, two calls bring it to 0, and only then does RemoveMaterial drop it.
		/// </summary>
		public static void DisposeMaterial(IMaterial theMaterial)
		{
			try
			{
				if (theMaterial == null)
				{
					return;
				}
				theMaterial.ReferenceCount--;
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Compares by GUID against the four materials created in StartupInitialize, so all four
		/// must be non-null when this runs.
		/// </summary>
		private static bool IsInternalMaterial(IMaterial mat)
		{
			return (mat.GUID == _defaultMaterial.GUID)
				|| (mat.GUID == _selectionMaterial.GUID)
				|| (mat.GUID == _transparentMaterial.GUID)
				|| (mat.GUID == _highlightMaterial.GUID);
		}

		/// <summary>
		/// Each guard returns quietly: the material must be registered, not locked, have a
		/// reference count of zero or below and not be one of the internal materials.
		/// </summary>
		public static void RemoveMaterial(IMaterial theMaterial)
		{
			try
			{
				if (theMaterial == null)
				{
					return;
				}
				if (!_materials.ContainsKey(theMaterial.GUID))
				{
					return;
				}
				if (theMaterial.LockDispose)
				{
					return;
				}
				if (theMaterial.ReferenceCount > 0)
				{
					return;
				}
				if (IsInternalMaterial(theMaterial))
				{
					return;
				}
				// Both texture slots are cleared before the material leaves the registry, so it no
				// longer points at any texture.
				theMaterial.BaseTexture = null;
				theMaterial.NormalMap = null;
				_materials.Remove(theMaterial.GUID);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Candidates go into a separate list first because removing entries from _materials while
		/// enumerating it would invalidate the enumerator; the same count, lock and internal tests
		/// as RemoveMaterial apply.
		/// </summary>
		public static void DisposeAllMaterials()
		{
			try
			{
				MaterialList toRemove = new MaterialList();
				foreach (KeyValuePair<Guid, IMaterial> entry in _materials)
				{
					if ((entry.Value.ReferenceCount <= 0) && !entry.Value.LockDispose && !IsInternalMaterial(entry.Value))
					{
						toRemove.Add(entry.Value);
					}
				}
				foreach (IMaterial mat in toRemove)
				{
					mat.BaseTexture = null;
					mat.NormalMap = null;
					_materials.Remove(mat.GUID);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Materials whose reference count is zero or below are left out whatever skipInternal
		/// says; skipInternal only decides whether the four internal materials appear among the
		/// rest.
		/// </summary>
		public static IMaterialList GetMaterials(bool skipInternal)
		{
			MaterialList list = new MaterialList();
			foreach (KeyValuePair<Guid, IMaterial> entry in _materials)
			{
				if (entry.Value.ReferenceCount > 0)
				{
					if (!skipInternal || !IsInternalMaterial(entry.Value))
					{
						list.Add(entry.Value);
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Name matching here is exact and case-sensitive, unlike FindTexture and FindSceneNode,
		/// and the first match in enumeration order is returned.
		/// </summary>
		public static IMaterial FindMaterial(string materialName)
		{
			try
			{
				foreach (KeyValuePair<Guid, IMaterial> entry in _materials)
				{
					if (entry.Value.Name == materialName)
					{
						return entry.Value;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		public static IMaterial FindMaterial(Guid materialGuid)
		{
			try
			{
				IMaterial mat;
				if (_materials.TryGetValue(materialGuid, out mat))
				{
					return mat;
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Must be called when a material's GUID changes. If another entry already owns newGuid,
		/// that entry is kept and mat ends up under neither key.
		/// </summary>
		public static void OnMaterialGuidChanged(IMaterial mat, Guid oldGuid, Guid newGuid)
		{
			_materials.Remove(oldGuid);
			if (!_materials.ContainsKey(newGuid))
			{
				_materials.Add(newGuid, mat);
			}
		}

		#endregion

		#region ---- TEXTURES ----

		/// <summary>
		/// Same case-insensitive first-match scan as FindMaterialFactory, over the texture
		/// factories.
		/// </summary>
		public static ITextureFactory FindTextureFactory(string factoryName)
		{
			try
			{
				foreach (ITextureFactory factory in _textureFactories)
				{
					if ((factory != null) && (string.Compare(factory.Name, factoryName, true) == 0))
					{
						return factory;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Null is logged rather than thrown, and a factory whose name is already registered is
		/// ignored.
		/// </summary>
		public static void RegisterTextureFactory(ITextureFactory factory)
		{
			try
			{
				if (factory == null)
				{
					throw new BaseArgumentNullException("");
				}
				if (FindTextureFactory(factory.Name) != null)
				{
					return;
				}
				_textureFactories.Add(factory);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		public static ITextureFactory UnregisterTextureFactory(string factoryName)
		{
			try
			{
				if ((factoryName == null) || (factoryName == string.Empty))
				{
					throw new BaseArgumentNullException("");
				}
				ITextureFactory factory = FindTextureFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				_textureFactories.Remove(factory);
				return factory;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// The created texture is recorded under its GUID; failures from the factory or registry
		/// turn into null.
		/// </summary>
		public static ITexture CreateTexture(string factoryName)
		{
			try
			{
				ITextureFactory factory = FindTextureFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				ITexture tex = factory.CreateTexture();
				if (tex == null)
				{
					return null;
				}
				_textures.Add(tex.GUID, tex);
				return tex;
			}
			catch
			{
				return null;
			}
		}

		public static ITexture CreateBaseTexture()
		{
			try
			{
				return CreateTexture("");
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Without a category, a relative name is resolved only against the texture file type's
		/// default paths.
		/// </summary>
		public static ITexture LoadTexture(string fileName)
		{
			return LoadTexture(fileName, FileTypeCategoryType.Unknown);
		}

		/// <summary>
		/// Relative names resolve against the Textures or Backgrounds category paths when that
		/// category is given; an Unknown category, or a category lookup that produced null, falls
		/// back to the texture file type's default paths.
		/// </summary>
		public static ITexture LoadTexture(string fileName, FileTypeCategoryType fileTypeCategory)
		{
			try
			{
				if (PathListItem.IsRelativePath(fileName))
				{
					if (fileTypeCategory == FileTypeCategoryType.Textures)
					{
						fileName = IOManager.IOCategories[FileTypeCategoryType.Textures].DefaultPaths.GetAbsolutePath(fileName);
					}
					else if (fileTypeCategory == FileTypeCategoryType.Backgrounds)
					{
						fileName = IOManager.IOCategories[FileTypeCategoryType.Backgrounds].DefaultPaths.GetAbsolutePath(fileName);
					}
					if ((fileTypeCategory == FileTypeCategoryType.Unknown) || (fileName == null))
					{
						fileName = IOManager.IORegistry[CyFileType.Texture].DefaultPaths.GetAbsolutePath(fileName);
					}
				}

				// If a registered texture already has this name (ignoring case), it is returned
				// and nothing is loaded from disk.
				ITexture existing = FindTexture(fileName);
				if (existing != null)
				{
					return existing;
				}

				ITextureLoader loader = IOManager.IORegistry[CyFileType.Texture].FindLoaderByExtension(fileName) as ITextureLoader;
				if (loader == null)
				{
					return null;
				}
				// A texture loaded from a file is not added to _textures here, unlike the stream
				// overload below.
				ITexture tex = loader.Load(fileName);
				if (tex == null)
				{
					return null;
				}

				// The stored name is made relative using the same category order as the path
				// resolution above; if no relative form is found, the full path becomes the name.
				string relativeName = null;
				if (fileTypeCategory == FileTypeCategoryType.Textures)
				{
					relativeName = IOManager.IOCategories[FileTypeCategoryType.Textures].DefaultPaths.GetRelativePath(fileName);
				}
				else if (fileTypeCategory == FileTypeCategoryType.Backgrounds)
				{
					relativeName = IOManager.IOCategories[FileTypeCategoryType.Backgrounds].DefaultPaths.GetRelativePath(fileName);
				}
				if ((fileTypeCategory == FileTypeCategoryType.Unknown) || (relativeName == null))
				{
					relativeName = IOManager.IORegistry[CyFileType.Texture].DefaultPaths.GetRelativePath(fileName);
				}
				tex.Name = relativeName ?? fileName;

				// When an image database file exists in the texture's folder, the physical size is
				// copied from its entry. The key is the lower-cased file name, e.g. "Wood.JPG" is
				// looked up as "wood.jpg". A failed read is only logged, and the texture is still
				// returned without a physical size.
				string databasePath = Path.Combine(Path.GetDirectoryName(fileName), "");
				if (File.Exists(databasePath))
				{
					using (ImageDatabaseFile db = new ImageDatabaseFile())
					{
						try
						{
							if (db.Read(databasePath))
							{
								string key = Path.GetFileName(fileName).ToLower();
								if (db.ImageDatabase.ContainsKey(key))
								{
									ImageData imageData = db.ImageDatabase[key];
									if (imageData != null)
									{
										tex.PhysicalWidth = imageData.Width;
										tex.PhysicalHeight = imageData.Height;
									}
								}
							}
						}
						catch (Exception ex)
						{
							Logging.Log(null, "", ex, LoggingType.Error);
						}
					}
				}
				return tex;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// The loader is chosen from the given extension. A null texture from the loader makes the
		/// GUID check throw, which the catch turns into null.
		/// </summary>
		public static ITexture LoadTexture(Stream inStream, string ext)
		{
			try
			{
				ITextureLoader loader = IOManager.IORegistry[CyFileType.Texture].FindLoaderByExtension("" + ext) as ITextureLoader;
				if (loader == null)
				{
					return null;
				}
				ITexture tex = loader.Load(inStream);
				if (!_textures.ContainsKey(tex.GUID))
				{
					_textures.Add(tex.GUID, tex);
				}
				return tex;
			}
			catch
			{
				return null;
			}
		}

		public static bool WriteTexture(ITexture tex, string fileName)
		{
			try
			{
				ITextureWriter writer = IOManager.IORegistry[CyFileType.Texture].FindWriterByExtension(fileName) as ITextureWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(tex, fileName);
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Unlike the material writer, the texture writer also receives the extension along with
		/// the stream.
		/// </summary>
		public static bool WriteTexture(ITexture tex, Stream inStream, string ext)
		{
			try
			{
				ITextureWriter writer = IOManager.IORegistry[CyFileType.Texture].FindWriterByExtension("" + ext) as ITextureWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(tex, inStream, ext);
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Idempotent by GUID: a texture already registered is left as is.
		/// </summary>
		public static void AddTexture(ITexture theTex)
		{
			try
			{
				if (theTex == null)
				{
					throw new BaseArgumentNullException("");
				}
				if (_textures.ContainsKey(theTex.GUID))
				{
					return;
				}
				_textures.Add(theTex.GUID, theTex);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Only decrements the count; RemoveTexture or DisposeAllTextures does the removal once it
		/// reaches zero or below.
		/// </summary>
		public static void DisposeTexture(ITexture theTexture)
		{
			try
			{
				if (theTexture == null)
				{
					return;
				}
				theTexture.ReferenceCount--;
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// The guards are checked in the order count, registration, lock. Each live renderer hears
		/// TextureDeleted before the texture leaves the registry, so the notification still sees
		/// the texture registered.
		/// </summary>
		public static void RemoveTexture(ITexture theTexture)
		{
			try
			{
				if (theTexture == null)
				{
					return;
				}
				if (theTexture.ReferenceCount > 0)
				{
					return;
				}
				if (!_textures.ContainsKey(theTexture.GUID))
				{
					return;
				}
				if (theTexture.LockDispose)
				{
					return;
				}
				foreach (IRenderer renderer in _renderers)
				{
					if (renderer != null)
					{
						renderer.TextureDeleted(theTexture);
					}
				}
				_textures.Remove(theTexture.GUID);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Collects first and removes afterwards to avoid changing _textures during enumeration;
		/// every renderer is told about each removed texture, just as RemoveTexture does.
		/// </summary>
		public static void DisposeAllTextures()
		{
			try
			{
				TextureList toRemove = new TextureList();
				foreach (KeyValuePair<Guid, ITexture> entry in _textures)
				{
					if ((entry.Value.ReferenceCount <= 0) && !entry.Value.LockDispose)
					{
						toRemove.Add(entry.Value);
					}
				}
				foreach (ITexture tex in toRemove)
				{
					foreach (IRenderer renderer in _renderers)
					{
						renderer.TextureDeleted(tex);
					}
					_textures.Remove(tex.GUID);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Case-insensitive, first match in enumeration order; LoadTexture uses this to avoid
		/// loading the same name twice.
		/// </summary>
		public static ITexture FindTexture(string textureName)
		{
			try
			{
				foreach (KeyValuePair<Guid, ITexture> entry in _textures)
				{
					if (string.Compare(entry.Value.Name, textureName, true) == 0)
					{
						return entry.Value;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		public static ITexture FindTexture(Guid textureGuid)
		{
			try
			{
				ITexture tex;
				if (_textures.TryGetValue(textureGuid, out tex))
				{
					return tex;
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Only textures with a positive reference count are returned, in a new list the caller may
		/// change freely.
		/// </summary>
		public static ITextureList GetTextures()
		{
			TextureList list = new TextureList();
			foreach (KeyValuePair<Guid, ITexture> entry in _textures)
			{
				if (entry.Value.ReferenceCount > 0)
				{
					list.Add(entry.Value);
				}
			}
			return list;
		}

		/// <summary>
		/// Re-keys a texture after a GUID change; if newGuid is already taken, the existing entry
		/// wins and tex is left unregistered.
		/// </summary>
		public static void OnTextureGuidChanged(ITexture tex, Guid oldGuid, Guid newGuid)
		{
			_textures.Remove(oldGuid);
			if (!_textures.ContainsKey(newGuid))
			{
				_textures.Add(newGuid, tex);
			}
		}

		#endregion

		#region ---- SCENE NODES ----

		public static ISceneNodeFactory FindSceneNodeFactory(string factoryName)
		{
			try
			{
				foreach (ISceneNodeFactory factory in _sceneNodeFactories)
				{
					if ((factory != null) && (string.Compare(factory.Name, factoryName, true) == 0))
					{
						return factory;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Null is logged and duplicate names are ignored, so the first factory registered under a
		/// name is the one CreateSceneNode uses.
		/// </summary>
		public static void RegisterSceneNodeFactory(ISceneNodeFactory factory)
		{
			try
			{
				if (factory == null)
				{
					throw new BaseArgumentNullException("");
				}
				if (FindSceneNodeFactory(factory.Name) != null)
				{
					return;
				}
				_sceneNodeFactories.Add(factory);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		public static ISceneNodeFactory UnregisterSceneNodeFactory(string factoryName)
		{
			try
			{
				if ((factoryName == null) || (factoryName == string.Empty))
				{
					throw new BaseArgumentNullException("");
				}
				ISceneNodeFactory factory = FindSceneNodeFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				_sceneNodeFactories.Remove(factory);
				return factory;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Every node created here is recorded under its GUID, which DisposeSceneNode later
		/// requires before it disposes anything.
		/// </summary>
		public static ISceneNode CreateSceneNode(string factoryName)
		{
			try
			{
				ISceneNodeFactory factory = FindSceneNodeFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				ISceneNode node = factory.CreateNode();
				if (node == null)
				{
					return null;
				}
				_sceneNodes.Add(node.GUID, node);
				return node;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// If no factory matches, CreateSceneNode returns null and setting ReferencedNode throws,
		/// which the catch turns into null; a factory returning another node type fails the cast
		/// the same way.
		/// </summary>
		public static ISceneNodeReference CreateSceneNodeReference(ISceneNode source)
		{
			try
			{
				ISceneNodeReference reference = (ISceneNodeReference)CreateSceneNode(A.LN.L(239811));
				reference.ReferencedNode = source;
				return reference;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// These helpers look factories up by fixed names, so each works only while a factory
		/// reporting that name is registered, and a node of the wrong type fails the cast and
		/// yields null.
		/// </summary>
		public static IGroupNode CreateGroupNode()
		{
			try
			{
				return (IGroupNode)CreateSceneNode("GroupNode");
			}
			catch
			{
				return null;
			}
		}

		public static IGeometryNode CreateGeometryNode()
		{
			try
			{
				return (IGeometryNode)CreateSceneNode("BallNode");
			}
			catch
			{
				return null;
			}
		}

		public static ILightNode CreateAmbientLight()
		{
			try
			{
				return (ILightNode)CreateSceneNode("AmbientLight");
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Asks for the factory named "OmniLight"; the preview code below uses the result as a
		/// directional light, setting its Direction.
		/// </summary>
		public static ILightNode CreateDirectionalLight()
		{
			try
			{
				return (ILightNode)CreateSceneNode("OmniLight");
			}
			catch
			{
				return null;
			}
		}

		public static ILightNode CreateSpotLight()
		{
			try
			{
				return (ILightNode)CreateSceneNode("SpotLight");
			}
			catch
			{
				return null;
			}
		}

		public static ILightNode CreatePositionalLight()
		{
			try
			{
				return (ILightNode)CreateSceneNode("PointLight");
			}
			catch
			{
				return null;
			}
		}

		public static ICameraNode CreateCameraNode()
		{
			try
			{
				return (ICameraNode)CreateSceneNode("Camera");
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// As with materials, a relative name is resolved against the object file type's default
		/// paths, and the extension then picks the loader; the result is not added to _sceneNodes
		/// here.
		/// </summary>
		public static ISceneNode LoadSceneNode(string fileName)
		{
			try
			{
				if (PathListItem.IsRelativePath(fileName))
				{
					fileName = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetAbsolutePath(fileName);
				}
				ISceneNodeLoader loader = IOManager.IORegistry[CyFileType.Object].FindLoaderByExtension(fileName) as ISceneNodeLoader;
				if (loader == null)
				{
					return null;
				}
				return loader.Load(fileName);
			}
			catch
			{
				return null;
			}
		}

		public static ISceneNode LoadSceneNode(Stream inStream, string ext)
		{
			try
			{
				ISceneNodeLoader loader = IOManager.IORegistry[CyFileType.Object].FindLoaderByExtension("" + ext) as ISceneNodeLoader;
				if (loader == null)
				{
					return null;
				}
				return loader.Load(inStream);
			}
			catch
			{
				return null;
			}
		}

		public static bool WriteSceneNode(ISceneNode node, string fileName)
		{
			try
			{
				ISceneNodeWriter writer = IOManager.IORegistry[CyFileType.Object].FindWriterByExtension(fileName) as ISceneNodeWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(node, fileName);
			}
			catch
			{
				return false;
			}
		}

		public static bool WriteSceneNode(ISceneNode node, Stream inStream, string ext)
		{
			try
			{
				ISceneNodeWriter writer = IOManager.IORegistry[CyFileType.Object].FindWriterByExtension("" + ext) as ISceneNodeWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(node, inStream, ext);
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// List overloads hand the whole node list to one writer call, so all nodes go to a single
		/// file or stream.
		/// </summary>
		public static bool WriteSceneNode(ISceneNodeList nodes, string fileName)
		{
			try
			{
				ISceneNodeWriter writer = IOManager.IORegistry[CyFileType.Object].FindWriterByExtension(fileName) as ISceneNodeWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(nodes, fileName);
			}
			catch
			{
				return false;
			}
		}

		public static bool WriteSceneNode(ISceneNodeList nodes, Stream inStream, string ext)
		{
			try
			{
				ISceneNodeWriter writer = IOManager.IORegistry[CyFileType.Object].FindWriterByExtension("" + ext) as ISceneNodeWriter;
				if (writer == null)
				{
					return false;
				}
				return writer.Write(nodes, inStream, ext);
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// A node is kept if it is unregistered, internal, locked or still contained in any
		/// registered scene graph; otherwise it is dropped from the registry, its display list's
		/// material is cleared, its children are disposed recursively and it is detached from its
		/// parent.
		/// </summary>
		public static void DisposeSceneNode(ISceneNode node)
		{
			try
			{
				if (node == null)
				{
					return;
				}
				if (!_sceneNodes.ContainsKey(node.GUID))
				{
					return;
				}
				if (node.IsInternal || node.LockDispose)
				{
					return;
				}
				foreach (ISceneGraph sg in _sceneGraphs)
				{
					if ((sg != null) && sg.Objects.Contains(node))
					{
						return;
					}
				}
				_sceneNodes.Remove(node.GUID);
				IDisplayList displayList = node.DisplayList;
				if (displayList != null)
				{
					displayList.Material = null;
				}
				// Counting down keeps the remaining child indices valid if clearing a child's
				// Parent removes it from this node's child list.
				for (int i = node.ChildCount - 1; i >= 0; i--)
				{
					DisposeSceneNode(node.GetChild(i));
				}
				node.Parent = null;
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// GetSceneNodes returns a new list, so DisposeSceneNode can change _sceneNodes during the
		/// loop; internal nodes are skipped, and nodes held by a scene graph survive through
		/// DisposeSceneNode's own check.
		/// </summary>
		public static void DisposeAllSceneNodes()
		{
			try
			{
				foreach (ISceneNode node in GetSceneNodes(true))
				{
					DisposeSceneNode(node);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		public static ISceneNode FindSceneNode(string nodeName)
		{
			try
			{
				foreach (KeyValuePair<Guid, ISceneNode> entry in _sceneNodes)
				{
					if (string.Compare(entry.Value.Name, nodeName, true) == 0)
					{
						return entry.Value;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		public static ISceneNode FindSceneNode(Guid nodeGuid)
		{
			try
			{
				ISceneNode node;
				if (_sceneNodes.TryGetValue(nodeGuid, out node))
				{
					return node;
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Builds a new list on each call, so callers may change the registry while they walk it.
		/// </summary>
		public static ISceneNodeList GetSceneNodes(bool skipInternal)
		{
			SceneNodeList list = new SceneNodeList();
			foreach (KeyValuePair<Guid, ISceneNode> entry in _sceneNodes)
			{
				if (skipInternal && entry.Value.IsInternal)
				{
					continue;
				}
				list.Add(entry.Value);
			}
			return list;
		}

		public static void OnSceneNodeGuidChanged(ISceneNode node, Guid oldGuid, Guid newGuid)
		{
			_sceneNodes.Remove(oldGuid);
			if (!_sceneNodes.ContainsKey(newGuid))
			{
				_sceneNodes.Add(newGuid, node);
			}
		}

		#endregion

		#region ---- RENDERERS ----

		public static IRendererFactory FindRendererFactory(string factoryName)
		{
			try
			{
				foreach (IRendererFactory factory in _rendererFactories)
				{
					if ((factory != null) && (string.Compare(factory.Name, factoryName, true) == 0))
					{
						return factory;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Null is logged and a repeated name is ignored, matching the other registration methods.
		/// </summary>
		public static void RegisterRendererFactory(IRendererFactory factory)
		{
			try
			{
				if (factory == null)
				{
					throw new BaseArgumentNullException("");
				}
				if (FindRendererFactory(factory.Name) != null)
				{
					return;
				}
				_rendererFactories.Add(factory);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		public static IRendererFactory UnregisterRendererFactory(string factoryName)
		{
			try
			{
				if ((factoryName == null) || (factoryName == string.Empty))
				{
					throw new BaseArgumentNullException("");
				}
				IRendererFactory factory = FindRendererFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				_rendererFactories.Remove(factory);
				return factory;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// A created renderer joins _renderers, and from then on it receives TextureDeleted and
		/// InvalidateTextureCache calls from this class.
		/// </summary>
		public static IRenderer CreateRenderer(string factoryName)
		{
			try
			{
				IRendererFactory factory = FindRendererFactory(factoryName);
				if (factory == null)
				{
					return null;
				}
				IRenderer renderer = factory.CreateRenderer();
				if (renderer == null)
				{
					return null;
				}
				_renderers.Add(renderer);
				return renderer;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// A renderer not in the list is ignored. After removal its background image is cleared,
		/// and every remaining renderer's texture cache is invalidated.
		/// </summary>
		public static void DisposeRenderer(IRenderer rd)
		{
			try
			{
				if (rd == null)
				{
					return;
				}
				int index = _renderers.IndexOf(rd);
				if (index < 0)
				{
					return;
				}
				_renderers.RemoveAt(index);
				rd.BackgroundImage = null;
				foreach (IRenderer renderer in _renderers)
				{
					renderer.InvalidateTextureCache();
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Walks backwards because DisposeRenderer removes from _renderers; with three renderers
		/// the indices are 2, 1, 0, and a forward walk would skip every other one.
		/// </summary>
		public static void DisposeAllRenderers()
		{
			try
			{
				for (int i = _renderers.Count - 1; i >= 0; i--)
				{
					DisposeRenderer(_renderers[i]);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		public static IRenderer FindRenderer(string rendererName)
		{
			try
			{
				foreach (IRenderer renderer in _renderers)
				{
					if ((renderer != null) && (string.Compare(renderer.Name, rendererName, true) == 0))
					{
						return renderer;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Linear scan by GUID, since renderers are kept in a list rather than a dictionary.
		/// </summary>
		public static IRenderer FindRenderer(Guid rendererGuid)
		{
			try
			{
				foreach (IRenderer renderer in _renderers)
				{
					if ((renderer != null) && (renderer.GUID == rendererGuid))
					{
						return renderer;
					}
				}
				return null;
			}
			catch
			{
				return null;
			}
		}

		#endregion

		#region ---- SCENE GRAPHS ----

		/// <summary>
		/// Every graph made here is registered, and its contents then block DisposeSceneNode until
		/// the graph itself is disposed.
		/// </summary>
		public static ISceneGraph CreateSceneGraph()
		{
			try
			{
				ISceneGraph sg = new SceneGraph.SceneGraph();
				_sceneGraphs.Add(sg);
				return sg;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// The graph leaves _sceneGraphs before its nodes are disposed, because DisposeSceneNode
		/// refuses any node still contained in a registered graph; in the other order no node would
		/// be freed.
		/// </summary>
		public static void DisposeSceneGraph(ISceneGraph sg)
		{
			try
			{
				if (sg == null)
				{
					return;
				}
				if (sg.LockDispose)
				{
					return;
				}
				int index = _sceneGraphs.IndexOf(sg);
				if (index < 0)
				{
					return;
				}
				_sceneGraphs.RemoveAt(index);
				foreach (ISceneNode node in sg.Objects)
				{
					DisposeSceneNode(node);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Backwards for the same reason as DisposeAllRenderers; graphs with LockDispose set stay
		/// in the list and are skipped.
		/// </summary>
		public static void DisposeAllSceneGraphs()
		{
			try
			{
				for (int i = _sceneGraphs.Count - 1; i >= 0; i--)
				{
					DisposeSceneGraph(_sceneGraphs[i]);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		#endregion

		#region ---- PREVIEWS ----

		/// <summary>
		/// Wraps the single node in a list so both overloads share one rendering path.
		/// </summary>
		public static Bitmap CreatePreviewForObject(ISceneNode theNode, int width, int height)
		{
			try
			{
				ISceneNodeList nodes = new SceneNodeList();
				nodes.Add(theNode);
				return CreatePreviewForObject(nodes, width, height);
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// The preview graph is built directly rather than through CreateSceneGraph, so it is never
		/// registered and doesn't keep the caller's nodes from being disposed.
		/// </summary>
		public static Bitmap CreatePreviewForObject(ISceneNodeList theNodes, int width, int height)
		{
			try
			{
				ISceneGraph sg = new SceneGraph.SceneGraph();
				foreach (ISceneNode node in theNodes)
				{
					sg.AddObject(node);
				}

				// Lighting is one weak ambient light plus four directional lights from the
				// diagonal directions, all with z = -1, at brightness 1.0, 0.8, 0.6 and 0.6; only
				// the first casts shadows.
				ILightNode light = CreateAmbientLight();
				sg.AddObject(light);
				light.Enabled = true;
				light.AmbientIntensity = 0.2;

				light = CreateDirectionalLight();
				sg.AddObject(light);
				light.Enabled = true;
				light.Direction = new Vector3(1.0, 1.0, -1.0);
				light.LightColor = new Color4(1.0, 1.0, 1.0, 1.0);
				light.CastsShadows = true;

				light = CreateDirectionalLight();
				sg.AddObject(light);
				light.Enabled = true;
				light.Direction = new Vector3(1.0, -1.0, -1.0);
				light.LightColor = new Color4(0.8, 0.8, 0.8, 1.0);
				light.CastsShadows = false;

				light = CreateDirectionalLight();
				sg.AddObject(light);
				light.Enabled = true;
				light.Direction = new Vector3(-1.0, 1.0, -1.0);
				light.LightColor = new Color4(0.6, 0.6, 0.6, 1.0);
				light.CastsShadows = false;

				light = CreateDirectionalLight();
				sg.AddObject(light);
				light.Enabled = true;
				light.Direction = new Vector3(-1.0, -1.0, -1.0);
				light.LightColor = new Color4(0.6, 0.6, 0.6, 1.0);
				light.CastsShadows = false;

				// The renderer is given a zero window handle and sized to the requested bitmap, so
				// it renders without an on-screen window.
				GLRenderer renderer = (GLRenderer)CreateRenderer("");
				renderer.GotWindow(IntPtr.Zero);
				renderer.Resize(width, height);
				renderer.BackgroundColor = new Color4(0.5, 0.5, 0.5, 0.0);
				renderer.AAMode = AntialiasMode.Middle;

				// With a square image the aspect stays 1; for 200 by 100 it is 2, which flips to
				// 0.5. With a bounding radius of 2, sqrt(2*2*5.5) = sqrt(22) ≈ 4.69, and times 0.5
				// the camera sits about 2.35 along +y from the center. Bounds of radius 1e-08 or
				// less leave the camera's default placement.
				ICameraNode camera = CreateCameraNode();
				camera.IsInternal = true;
				double radius = sg.WorldBounds.SphereRadius;
				Vector3 center = sg.WorldBounds.SphereCenter;
				if (radius > 1e-08)
				{
					camera.Target = center;
					double aspect = (double)width / (double)height;
					if (aspect > 1.0)
					{
						aspect = 1.0 / aspect;
					}
					double distance = aspect * Math.Sqrt(radius * radius * 5.5);
					camera.Position = new Vector3(center.x, center.y + distance, center.z);
					camera.SetPhiPsi(310.0, -30.0);
				}

				renderer.Render(sg, camera);
				// The bitmap is taken before LostWindow and DisposeRenderer, and DisposeRenderer
				// also drops the temporary renderer from _renderers.
				Bitmap result = renderer.Target;
				renderer.LostWindow();
				DisposeRenderer(renderer);

				// The caller's nodes are taken back out of the preview graph so they aren't left
				// attached to it after the call.
				foreach (ISceneNode node in theNodes)
				{
					sg.RemoveObject(node);
				}
				return result;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Uses a single node carrying the material, a gradient background and a fixed camera
		/// position instead of framing by bounds.
		/// </summary>
		public static Bitmap CreatePreviewForMaterial(IMaterial theMaterial, int width, int height)
		{
			try
			{
				ISceneGraph sg = new SceneGraph.SceneGraph();
				ISceneNode node = CreateSceneNode("");
				node.Material = theMaterial;
				sg.AddObject(node);

				GLRenderer renderer = (GLRenderer)CreateRenderer("");
				renderer.GotWindow(IntPtr.Zero);
				renderer.Resize(width, height);
				renderer.BackgroundColor = new Color4(0.5, 0.5, 0.5, 0.0);
				renderer.BackgroundMode = BackgroundMode.GradientColors;
				renderer.AAMode = AntialiasMode.Middle;

				ICameraNode camera = CreateCameraNode();
				camera.IsInternal = true;
				camera.Position = new Vector3(1.2, -1.0, 0.9);

				renderer.Render(sg, camera);
				Bitmap result = renderer.Target;
				renderer.LostWindow();
				DisposeRenderer(renderer);
				sg.RemoveObject(node);
				return result;
			}
			catch
			{
				return null;
			}
		}

		#endregion

		#region ---- RENDER LOCK ----

		/// <summary>
		/// The critical section is set up on first use, then entered. Calls must be paired with
		/// ReleaseRenderLock, and a Win32 critical section lets the owning thread enter again as
		/// long as it leaves the same number of times.
		/// </summary>
		public static void GetRenderLock()
		{
			try
			{
				if (_renderLockUninitialized)
				{
					Kernel32Api.InitializeCriticalSection(ref _renderLock);
					_renderLockUninitialized = false;
				}
				Kernel32Api.EnterCriticalSection(ref _renderLock);
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		/// <summary>
		/// Before the first GetRenderLock there is nothing to leave, so this does nothing.
		/// </summary>
		public static void ReleaseRenderLock()
		{
			try
			{
				if (!_renderLockUninitialized)
				{
					Kernel32Api.LeaveCriticalSection(ref _renderLock);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		#endregion

		#region ---- STARTUP ----

		/// <summary>
		/// Order matters here: the default material factory must be the first entry so
		/// _materialFactories[0] is it when the four internal materials are made, then the file
		/// handlers and the texture, node and renderer factories are installed. Later registrations
		/// of the same names are ignored by the Register methods.
		/// </summary>
		public static void StartupInitialize()
		{
			try
			{
				if (_initialized)
				{
					return;
				}

				_materialFactories.Add(new Brivelin.MeltaBex.Internal.DefMaterialFactory());

				_defaultMaterial = _materialFactories[0].CreateMaterial();
				_defaultMaterial.Name = ResourceHelper.GetString("");
				_materials.Add(_defaultMaterial.GUID, _defaultMaterial);

				// Each internal material is added to _materials directly under its GUID, and
				// IsInternalMaterial later keeps these four from being removed.
				_selectionMaterial = _materialFactories[0].CreateMaterial();
				_selectionMaterial.BaseColor = new Color4(1.0, 0.0, 0.0);
				_selectionMaterial.Name = ResourceHelper.GetString("");
				_materials.Add(_selectionMaterial.GUID, _selectionMaterial);

				_transparentMaterial = _materialFactories[0].CreateMaterial();
				_transparentMaterial.Transparency = 0.5;
				_transparentMaterial.Name = ResourceHelper.GetString("");
				_materials.Add(_transparentMaterial.GUID, _transparentMaterial);

				_highlightMaterial = _materialFactories[0].CreateMaterial();
				_highlightMaterial.BaseColor = new Color4(0.0, 1.0, 0.0);
				_highlightMaterial.Name = ResourceHelper.GetString("");
				_materials.Add(_highlightMaterial.GUID, _highlightMaterial);

				IOManager.IORegistry[CyFileType.Material].Loaders.Add(new BaseMaterialLoader());
				IOManager.IORegistry[CyFileType.Material].Writers.Add(new BaseMaterialWriter());

				_textureFactories.Add(new Brivelin.MeltaBex.Internal.DefTextureFactory());
				IOManager.IORegistry[CyFileType.Texture].Loaders.Add(new A.TextureLoader());
				IOManager.IORegistry[CyFileType.Texture].Writers.Add(new A.TextureWriter());

				_sceneNodeFactories.Add(new GroupNodeFactory());
				_sceneNodeFactories.Add(new BallNodeFactory());
				_sceneNodeFactories.Add(new A.SceneNodeReferenceFactory());
				_sceneNodeFactories.Add(new A.AmbientLightCreator());
				_sceneNodeFactories.Add(new A.DirectionalLightCreator());
				_sceneNodeFactories.Add(new A.SpotLightCreator());
				_sceneNodeFactories.Add(new A.OmniLightCreator());
				_sceneNodeFactories.Add(new A.CameraNodeCreator());
				_sceneNodeFactories.Add(new A.BoxNodeFactory());
				_sceneNodeFactories.Add(new A.EllipsoidNodeFactory());
				_sceneNodeFactories.Add(new A.ConeNodeFactory());
				_sceneNodeFactories.Add(new A.TorusNodeFactory());
				_sceneNodeFactories.Add(new A.LightNodeCreator());
				_sceneNodeFactories.Add(new MaterialPreviewNodeFactory());
				_sceneNodeFactories.Add(new CachedGeometryNodeFactory());

				IOManager.IORegistry[CyFileType.Object].Loaders.Add(new CygSceneNodeLoader());
				IOManager.IORegistry[CyFileType.Object].Writers.Add(new CYGObjectWriter());

				_rendererFactories.Add(new A.RendererFactory());
				// The renderers 007 asks for by name: its 3D view's (an outside plug-in, here a stand-in)
				// and the software ray tracer A.RayTracer for its saved view points.
				_rendererFactories.Add(new Brivelin.MeltaBex.Renderer.NamedRendererFactory("CyRenderingVRay", f => new Brivelin.MeltaBex.Renderer.VRayRendererStandIn(f)));
				_rendererFactories.Add(new Brivelin.MeltaBex.Renderer.NamedRendererFactory("RENDERER_VECTOR", f => new A.RayTracer(f)));

				new Brivelin.MeltaBex.Renderer.OpenGLProperties(true);

				_initialized = true;
			}
			catch (Exception ex)
			{
				Logging.Log(null, "", ex, LoggingType.Error);
			}
		}

		#endregion
	}
}
