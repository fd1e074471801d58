/*
 * Holds the settings of a surface material (colors, intensities, texture and normal-map paths,
 * preview options) as dialog data that a settings page edits, a 3D preview renders, and
 * configuration defaults and preset files persist. Values go out to an IMaterial through
 * CopyValuesTo(IMaterial) and come back through CopyValuesFrom(IMaterial), while copies between
 * instances of this class use the private field-by-field CopyValuesTo. Texture paths are held
 * absolute in memory; WriteDefaults stores them relative to default paths when it can, and
 * ReadDefaults resolves them again. Texture objects are kept only for textures without a file
 * name; otherwise they are loaded from the path on each copy to a material.
 */
using System;
using System.IO;
using System.Drawing;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;


namespace Brivelin.CyCore.Graphics3D
{
	/// <since>CC4.0</since>
	[Serializable]
	public class BaseMaterialData : CyDialogData, ICyDialogPageProvider, ICyDialogPageCustomizer,
		ICyDialogDefaultsProvider, ICyDialogPresetProvider, ICyDialogPreviewProvider
	{
		#region Serialize

		/// <summary>
		/// Deserialization constructor: reads each field under the same single-character key that
		/// GetObjectData writes, so the two must change together; a key absent from the stream
		/// makes GetValue throw a SerializationException.
		/// </summary>
		public BaseMaterialData(SerializationInfo info, StreamingContext context)
		{
			name = (string)info.GetValue("k", typeof(string));
			twoSided = (bool)info.GetValue("l", typeof(bool));
			baseColor = (Color)info.GetValue("m", typeof(Color));
			ambientIntensity = (double)info.GetValue("n", typeof(double));
			diffuseIntensity = (double)info.GetValue("o", typeof(double));
			specularColor = (Color)info.GetValue("p", typeof(Color));
			specularIntensity = (double)info.GetValue("q", typeof(double));
			shininess = (double)info.GetValue("r", typeof(double));
			isReflective = (bool)info.GetValue("s", typeof(bool));
			emissiveColor = (Color)info.GetValue("t", typeof(Color));
			emissiveIntensity = (double)info.GetValue("u", typeof(double));
			transparency = (double)info.GetValue("v", typeof(double));
			refraction = (double)info.GetValue("w", typeof(double));
			baseTextureFile = (string)info.GetValue("x", typeof(string));
			normalMapFile = (string)info.GetValue("y", typeof(string));
			normalMapGain = (double)info.GetValue("z", typeof(double));
			reflectionMap = (bool)info.GetValue("0", typeof(bool));
			textureMix = (double)info.GetValue("1", typeof(double));
		}

		#endregion

		#region Construction

		/// <summary>
		/// The empty instance of <see cref="BaseMaterialData" />.
		/// </summary>
		/// <remarks>
		/// It holds the default values. Use this instance if you don't want to change some values.
		/// The values are independent of the configuration. Hence, it will always return the
		/// original values.
		/// </remarks>
		public static readonly BaseMaterialData Empty = new BaseMaterialData();

		#endregion

		/// <summary>
		/// Leaves every field at its initializer, and these are the same values ReadDefaults falls
		/// back to when an option is missing, so a fresh instance and an empty configuration give
		/// identical data.
		/// </summary>
		public BaseMaterialData()
			: base()
		{
		}

		/// <summary>
		/// The call resolves to the private CopyValuesTo(BaseMaterialData), so every field is
		/// copied, and any kept texture objects end up referenced by both instances.
		/// </summary>
		public BaseMaterialData(BaseMaterialData source)
			: base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			source.CopyValuesTo(this);
		}

		#region Properties

		/// <summary>
		/// The setter ignores null and keeps the previous name; CopyValuesFrom and ReadDefaults
		/// assign the field directly and bypass that check.
		/// </summary>
		private string name = string.Empty;
		public string Name
		{
			get { return name; }
			set
			{
				if (value == null)
					return;
				name = value;
			}
		}
		private bool twoSided = false;
		public bool TwoSided
		{
			get { return twoSided; }
			set { twoSided = value; }
		}
		private Color baseColor = Color.Empty;
		public Color BaseColor
		{
			get { return baseColor; }
			set { baseColor = value; }
		}
		/// <summary>
		/// Has no public property and is not passed to IMaterial; it travels only through
		/// serialization, the configuration defaults and the copy between instances.
		/// </summary>
		private double ambientIntensity = 0.2;
		private double diffuseIntensity = 0.6;
		public double DiffuseIntensity
		{
			get { return diffuseIntensity; }
			set { diffuseIntensity = value; }
		}
		private Color specularColor = Color.Empty;
		public Color SpecularColor
		{
			get { return specularColor; }
			set { specularColor = value; }
		}
		private double specularIntensity = 0.4;
		public double SpecularIntensity
		{
			get { return specularIntensity; }
			set { specularIntensity = value; }
		}
		private double shininess = 0.5;
		public double Shininess
		{
			get { return shininess; }
			set { shininess = value; }
		}
		private bool isReflective = false;
		public bool IsReflective
		{
			get { return isReflective; }
			set { isReflective = value; }
		}
		private Color emissiveColor = Color.Empty;
		public Color EmissiveColor
		{
			get { return emissiveColor; }
			set { emissiveColor = value; }
		}
		private double emissiveIntensity = 0.0;
		public double EmissiveIntensity
		{
			get { return emissiveIntensity; }
			set { emissiveIntensity = value; }
		}
		private double transparency = 0.0;
		public double Transparency
		{
			get { return transparency; }
			set { transparency = value; }
		}
		private double refraction = 1.0;
		public double Refraction
		{
			get { return refraction; }
			set { refraction = value; }
		}
		/// <summary>
		/// Set only by CopyValuesFrom for a texture whose name is empty, or by the copy between
		/// instances; every accepted BaseTextureFile assignment clears it again.
		/// </summary>
		private ITexture baseTexture = null;
		private string baseTextureFile = string.Empty;
		public string BaseTextureFile
		{
			get { return baseTextureFile; }
			set
			{
				// Null or empty input clears both the path and any kept texture object.
				if (value == null || value.Length < 1)
				{
					baseTextureFile = string.Empty;
					baseTexture = null;
					return;
				}

				// A relative name is resolved through the image file type's default paths; if that
				// gives null or a file that does not exist, the assignment is ignored and the
				// previous path and texture object stay as they were.
				string imageFile = IOManager.IORegistry[CyFileType.Image].DefaultPaths.GetAbsolutePath(value);
				if (imageFile == null || !File.Exists(imageFile))
					return;

				baseTextureFile = imageFile;
				baseTexture = null;
			}
		}
		private ITexture normalMap = null;
		private string normalMapFile = string.Empty;
		public string NormalMapFile
		{
			get { return normalMapFile; }
			set
			{
				if (value == null || value.Length < 1)
				{
					normalMapFile = string.Empty;
					this.normalMap = null;
					return;
				}

				// The local variable shadows the normalMap field, which is why the field is
				// reached through this.normalMap here and below.
				string normalMap = GetNormalMapAbsolutePath(value);
				if (normalMap == null || !File.Exists(normalMap))
					return;

				normalMapFile = normalMap;
				this.normalMap = null;
			}
		}
		private double normalMapGain = 0.5;
		public double NormalMapGain
		{
			get { return normalMapGain; }
			set { normalMapGain = value; }
		}
		private bool reflectionMap = false;
		public bool ReflectionMap
		{
			get { return reflectionMap; }
			set { reflectionMap = value; }
		}
		private double textureMix = 0.0;
		public double TextureMix
		{
			get { return textureMix; }
			set { textureMix = value; }
		}
		/// <summary>
		/// Used only by the preview; kept in the configuration defaults and the copy between
		/// instances, not passed to IMaterial.
		/// </summary>
		private bool scaleTexcoords = false;
		public bool ScaleTexcoords
		{
			get { return scaleTexcoords; }
			set { scaleTexcoords = value; }
		}
		private PreviewObjectType objectType = PreviewObjectType.Sphere;
		public PreviewObjectType ObjectType
		{
			get { return objectType; }
			set { objectType = value; }
		}

		/// <summary>
		/// Checks the disk each time it is read, so a file removed after it was assigned makes
		/// CopyValuesTo fall back to the kept texture object or to no texture.
		/// </summary>
		private bool HasValidBaseTextureFile
		{
			get
			{
				if (baseTextureFile != null && baseTextureFile.Length > 0)
					return File.Exists(baseTextureFile);
				return false;
			}
		}
		private bool HasValidNormalMapFile
		{
			get
			{
				if (normalMapFile != null && normalMapFile.Length > 0)
					return File.Exists(normalMapFile);
				return false;
			}
		}

		#endregion

		#region Data Handling

		/// <summary>
		/// Null throws, copying onto itself does nothing, and a destination of any other
		/// CyDialogData type is left unchanged without error.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");
			if (destination == this)
				return;

			BaseMaterialData destinationData = destination as BaseMaterialData;
			if (destinationData == null)
				return;

			CopyValuesTo(destinationData);
		}

		/// <summary>
		/// Colors are copied into the material's own color objects rather than replacing them;
		/// ambientIntensity, scaleTexcoords and objectType have no counterpart on IMaterial and are
		/// not transferred.
		/// </summary>
		public void CopyValuesTo(IMaterial destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination"); // no return

			destination.Name = Name;
			destination.TwoSided = TwoSided;
			destination.BaseColor.CopyValuesFrom(BaseColor);
			destination.DiffuseIntensity = DiffuseIntensity;
			destination.SpecularColor.CopyValuesFrom(SpecularColor);
			destination.SpecularIntensity = SpecularIntensity;
			destination.Shininess = Shininess;
			destination.IsReflective = IsReflective;
			destination.EmissiveColor.CopyValuesFrom(EmissiveColor);
			destination.EmissiveIntensity = EmissiveIntensity;
			destination.Transparency = Transparency;
			destination.Refraction = Refraction;

			// Texture priority: an existing file is loaded fresh through SceneManager, otherwise a
			// kept texture object is handed on, otherwise the material's texture is cleared; the
			// normal map below follows the same order.
			if (HasValidBaseTextureFile)
				destination.BaseTexture = SceneManager.LoadTexture(baseTextureFile);
			else if (baseTexture != null)
				destination.BaseTexture = baseTexture;
			else
				destination.BaseTexture = null;

			if (HasValidNormalMapFile)
				destination.NormalMap = SceneManager.LoadTexture(normalMapFile, FileTypeCategoryType.NormalMaps);
			else if (normalMap != null)
				destination.NormalMap = normalMap;
			else
				destination.NormalMap = null;

			destination.NormalMapGain = NormalMapGain;
			destination.ReflectionMap = ReflectionMap;
			destination.TextureMix = TextureMix;
			// Modulation is switched on only for a mix above 0.001, so 0.0005 turns it off while
			// 0.25 turns it on.
			destination.TextureModulation = TextureMix > 1e-3;
		}

		/// <summary>
		/// Scalar values and colors are written straight into the fields, but texture paths go
		/// through the property setters so they are resolved and checked like user input.
		/// </summary>
		public void CopyValuesFrom(IMaterial source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			name = source.Name;
			twoSided = source.TwoSided;
			source.BaseColor.CopyValuesTo(out baseColor);
			diffuseIntensity = source.DiffuseIntensity;
			source.SpecularColor.CopyValuesTo(out specularColor);
			specularIntensity = source.SpecularIntensity;
			shininess = source.Shininess;
			isReflective = source.IsReflective;
			source.EmissiveColor.CopyValuesTo(out emissiveColor);
			emissiveIntensity = source.EmissiveIntensity;
			transparency = source.Transparency;
			refraction = source.Refraction;

			if (source.HasTexture)
			{
				// A texture with an empty name makes the setter clear the path; the branch below
				// then keeps the texture object itself and stores its name, so CopyValuesTo can
				// pass the texture on without a file.
				BaseTextureFile = source.BaseTexture.Name;
				if (BaseTextureFile == null || BaseTextureFile.Length == 0)
				{ // transient texture
					baseTexture = source.BaseTexture;
					baseTextureFile = source.BaseTexture.Name;
				}
			}
			else
				BaseTextureFile = string.Empty;

			if (source.HasNormalMap)
			{
				NormalMapFile = source.NormalMap.Name;
				if (NormalMapFile == null || NormalMapFile.Length == 0)
				{ // transient texture
					normalMap = source.NormalMap;
					normalMapFile = source.NormalMap.Name;
				}
			}
			else
				NormalMapFile = string.Empty;

			normalMapGain = source.NormalMapGain;
			reflectionMap = source.ReflectionMap;
			textureMix = source.TextureMix;
		}

		/// <summary>
		/// With a normal-map category, relative paths are resolved against its default paths and
		/// absolute ones returned unchanged; without it the image registry's default paths are
		/// used, and without either the input is returned as is. The result may be null when
		/// resolution fails, which callers check.
		/// </summary>
		internal static string GetNormalMapAbsolutePath(string normalMap)
		{
			IFileTypeCategory normalmapCat = IOManager.IOCategories[FileTypeCategoryType.NormalMaps];
			if (normalmapCat != null)
			{
				if (PathListItem.IsRelativePath(normalMap))
					return normalmapCat.DefaultPaths.GetAbsolutePath(normalMap);
				else
					return normalMap;
			}

			IORegister imgReg = IOManager.IORegistry[CyFileType.Image];
			if (imgReg != null && PathListItem.IsRelativePath(normalMap))
				return imgReg.DefaultPaths.GetAbsolutePath(normalMap);
			else
				return normalMap;
		}

		/// <summary>
		/// Plain field-by-field copy including scaleTexcoords, objectType and the texture objects
		/// by reference; it does no checks, so callers must pass a non-null destination.
		/// </summary>
		private void CopyValuesTo(BaseMaterialData destination)
		{
			destination.baseTexture = baseTexture;
			destination.normalMap = normalMap;

			destination.name = name;
			destination.twoSided = twoSided;
			destination.baseColor = baseColor;
			destination.ambientIntensity = ambientIntensity;
			destination.diffuseIntensity = diffuseIntensity;
			destination.specularColor = specularColor;
			destination.specularIntensity = specularIntensity;
			destination.shininess = shininess;
			destination.isReflective = isReflective;
			destination.emissiveColor = emissiveColor;
			destination.emissiveIntensity = emissiveIntensity;
			destination.transparency = transparency;
			destination.refraction = refraction;
			destination.baseTextureFile = baseTextureFile;
			destination.normalMapFile = normalMapFile;
			destination.normalMapGain = normalMapGain;
			destination.reflectionMap = reflectionMap;
			destination.textureMix = textureMix;
			destination.scaleTexcoords = scaleTexcoords;
			destination.objectType = objectType;
		}

		#endregion

		#region Dialog Management

		/// <summary>
		/// Builds the single settings page, bound to this instance so edits land in these fields.
		/// Custom text and images from CustomizeText and CustomizeImage replace the built-in ones,
		/// and the page goes under the parent node when one is given, else at the container's top
		/// level. Returns false only for null args.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
				return false;

			BaseMaterialDataPage page = new BaseMaterialDataPage();
			page.SetDataReference(this);

			if (customText != null && customText.Length > 0)
				page.Text = customText;
			if (customListImage != null)
				page.ListImage = customListImage;
			else
				page.ListImage = ResourceHelper.LoadBitmap("Resources.EditMaterial_List.png");
			if (customTreeImage != null)
				page.TreeImage = customTreeImage;
			else
				page.TreeImage = ResourceHelper.LoadBitmap("Resources.EditMaterial_Tree.png");

			if (args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add(page);
			else
				args.PageContainer.PageNodes.Add(page);
			return true;
		}

		#endregion

		#region Customization

		private string customText = null;
		private Image customListImage = null;
		private Image customTreeImage = null;

		/// <summary>
		/// One page, so the customization methods accept only page index 0 and ignore every other
		/// index.
		/// </summary>
		public int PageCount
		{
			get { return 1; }
		}

		public void CustomizeText(int pageIndex, string text)
		{
			if (pageIndex == 0)
				customText = text;
		}

		/// <summary>
		/// Images already set are disposed before being replaced, so this object takes ownership of
		/// the images passed in.
		/// </summary>
		public void CustomizeImage(int pageIndex, Image listImage, Image treeImage)
		{
			if (pageIndex == 0)
			{
				if (customListImage != null)
					customListImage.Dispose();
				customListImage = listImage;

				if (customTreeImage != null)
					customTreeImage.Dispose();
				customTreeImage = treeImage;
			}
		}

		#endregion

		#region Default Management

		/// <summary>
		/// Reads each option by the same key used for serialization; a missing option or a null
		/// value restores the initializer default, and the casts expect each value stored with the
		/// type WriteDefaults wrote. Returns false, changing nothing, when there is no category.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return false;

			CyConfigOption option = category.Options["k"];
			if (option != null && option.Value != null)
				name = (string)option.Value;
			else
				name = string.Empty;

			option = category.Options["l"];
			if (option != null && option.Value != null)
				twoSided = (bool)option.Value;
			else
				twoSided = false;

			option = category.Options["m"];
			if (option != null && option.Value != null)
				baseColor = (Color)option.Value;
			else
				baseColor = Color.Empty;
			option = category.Options["n"];
			if (option != null && option.Value != null)
				ambientIntensity = (double)option.Value;
			else
				ambientIntensity = 0.2;
			option = category.Options["o"];
			if (option != null && option.Value != null)
				diffuseIntensity = (double)option.Value;
			else
				diffuseIntensity = 0.6;

			option = category.Options["p"];
			if (option != null && option.Value != null)
				specularColor = (Color)option.Value;
			else
				specularColor = Color.Empty;
			option = category.Options["q"];
			if (option != null && option.Value != null)
				specularIntensity = (double)option.Value;
			else
				specularIntensity = 0.4;
			option = category.Options["r"];
			if (option != null && option.Value != null)
				shininess = (double)option.Value;
			else
				shininess = 0.5;

			option = category.Options["s"];
			if (option != null && option.Value != null)
				isReflective = (bool)option.Value;
			else
				isReflective = false;

			option = category.Options["t"];
			if (option != null && option.Value != null)
				emissiveColor = (Color)option.Value;
			else
				emissiveColor = Color.Empty;
			option = category.Options["u"];
			if (option != null && option.Value != null)
				emissiveIntensity = (double)option.Value;
			else
				emissiveIntensity = 0;
			option = category.Options["v"];
			if (option != null && option.Value != null)
				transparency = (double)option.Value;
			else
				transparency = 0;
			option = category.Options["w"];
			if (option != null && option.Value != null)
				refraction = (double)option.Value;
			else
				refraction = 1;

			// Stored paths are resolved against the default paths but not checked for existence.
			// A relative path written by WriteDefaults becomes absolute again here.
			option = category.Options["x"];
			if (option != null && option.Value != null)
				baseTextureFile = (string)option.Value;
			else
				baseTextureFile = string.Empty;
			// If resolution yields null, the stored string is kept unchanged rather than cleared.
			if (baseTextureFile.Length > 0)
				baseTextureFile = IOManager.IORegistry[CyFileType.Image].DefaultPaths.GetAbsolutePath(baseTextureFile) ?? baseTextureFile;
			option = category.Options["y"];
			if (option != null && option.Value != null)
				normalMapFile = (string)option.Value;
			else
				normalMapFile = string.Empty;
			if (normalMapFile.Length > 0)
				normalMapFile = GetNormalMapAbsolutePath(normalMapFile) ?? normalMapFile;
			option = category.Options["z"];
			if (option != null && option.Value != null)
				normalMapGain = (double)option.Value;
			else
				normalMapGain = 0.5;
			option = category.Options["0"];
			if (option != null && option.Value != null)
				reflectionMap = (bool)option.Value;
			else
				reflectionMap = false;
			option = category.Options["1"];
			if (option != null && option.Value != null)
				textureMix = (double)option.Value;
			else
				textureMix = 0;
			// Keys "2" and "3" hold the preview settings; the object type is stored as an int and
			// cast back to the enum.
			option = category.Options["2"];
			if (option != null && option.Value != null)
				scaleTexcoords = (bool)option.Value;
			else
				scaleTexcoords = false;

			option = category.Options["3"];
			if (option != null && option.Value != null)
				objectType = (PreviewObjectType)(int)option.Value;
			else
				objectType = PreviewObjectType.Sphere;

			return true;
		}

		/// <summary>
		/// Writes each field under its key and skips any key whose option comes back null. The
		/// result is that of PersistChanges, so true means the configuration was actually saved,
		/// not only updated in memory.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat == null)
				return false;

			CyConfigOption option = cat.Options["k", true];
			if (option != null)
				option.Value = name;

			option = cat.Options["l", true];
			if (option != null)
				option.Value = twoSided;

			option = cat.Options["m", true];
			if (option != null)
				option.Value = baseColor;
			option = cat.Options["n", true];
			if (option != null)
				option.Value = ambientIntensity;
			option = cat.Options["o", true];
			if (option != null)
				option.Value = diffuseIntensity;

			option = cat.Options["p", true];
			if (option != null)
				option.Value = specularColor;
			option = cat.Options["q", true];
			if (option != null)
				option.Value = specularIntensity;
			option = cat.Options["r", true];
			if (option != null)
				option.Value = shininess;
			option = cat.Options["s", true];
			if (option != null)
				option.Value = isReflective;
			option = cat.Options["t", true];
			if (option != null)
				option.Value = emissiveColor;
			option = cat.Options["u", true];
			if (option != null)
				option.Value = emissiveIntensity;
			option = cat.Options["v", true];
			if (option != null)
				option.Value = transparency;
			option = cat.Options["w", true];
			if (option != null)
				option.Value = refraction;

			option = cat.Options["x", true];
			if (option != null)
			{
				// A path under one of the image default folders is written relative, so
				// ReadDefaults can resolve it back to absolute; when no relative form is returned
				// the absolute path is written.
				string relativeBaseTextureFile = IOManager.IORegistry[CyFileType.Image].DefaultPaths.GetRelativePath(baseTextureFile);
				option.Value = relativeBaseTextureFile ?? baseTextureFile;
			}
			option = cat.Options["y", true];
			if (option != null)
			{
				// Without a normal-map category the relative path stays null and the absolute path
				// is written.
				string relativeNormalMapFile = null;
				IFileTypeCategory normalmapCat = IOManager.IOCategories[FileTypeCategoryType.NormalMaps];
				if (normalmapCat != null)
					relativeNormalMapFile = normalmapCat.DefaultPaths.GetRelativePath(normalMapFile);
				option.Value = relativeNormalMapFile ?? normalMapFile;
			}
			option = cat.Options["z", true];
			if (option != null)
				option.Value = normalMapGain;
			option = cat.Options["0", true];
			if (option != null)
				option.Value = reflectionMap;
			option = cat.Options["1", true];
			if (option != null)
				option.Value = textureMix;
			option = cat.Options["2", true];
			if (option != null)
				option.Value = scaleTexcoords;

			option = cat.Options["3", true];
			if (option != null)
				option.Value = (int)objectType;

			return cat.Configuration.PersistChanges();
		}

		#endregion

		#region Preset Management

		/// <summary>
		/// Resets to the values of Empty, then overlays the configured dialog defaults, then tells
		/// the dialog to refresh. If the category is null, ReadDefaults changes nothing and Empty's
		/// values remain.
		/// </summary>
		public void InitPresetData()
		{
			CopyValuesFrom(Empty);

			CyDialogDefaultsEventArgs eventArgs = new CyDialogDefaultsEventArgs();
			eventArgs.ConfigCategory = GlobalConfig.Categories[GetCategoryName(CyConfigCategoryType.DefaultDialogData)];

			bool result = ReadDefaults(eventArgs);

			FireUpdateDialog(null);
		}

		/// <summary>
		/// Returns false when the user cancels or the chosen loader is not an IMaterialLoader. The
		/// loaded material is copied in and the dialog refreshed before the temporary material is
		/// disposed.
		/// </summary>
		public bool LoadPresetData()
		{
			CyOpenFileDialog loadMaterialDialog = new CyOpenFileDialog(CyFileType.Material);
			if (loadMaterialDialog.ShowDialog(Application.MDIWindow) == DialogResult.OK)
			{
				IMaterialLoader loader = loadMaterialDialog.ChosenLoader as IMaterialLoader;
				if (loader == null)
					return false;

				IMaterial tmpMat = loader.Load(loadMaterialDialog.ChosenFile);
				CopyValuesFrom(tmpMat);
				FireUpdateDialog(null);
				SceneManager.DisposeMaterial(tmpMat);

				return true;
			}
			return false;
		}

		/// <summary>
		/// Returns false when the user cancels or the chosen writer is not an IMaterialWriter; the
		/// values reach the file through a temporary material filled by CopyValuesTo.
		/// </summary>
		public bool SavePresetData()
		{
			CySaveFileDialog saveMaterialDialog = new CySaveFileDialog(CyFileType.Material);
			if (saveMaterialDialog.ShowDialog(Application.MDIWindow) == DialogResult.OK)
			{
				IMaterialWriter writer = saveMaterialDialog.ChosenWriter as IMaterialWriter;
				if (writer == null)
					return false;

				// The temporary material is disposed even if writing throws, because the catch
				// only logs the error. The method returns whether the writer succeeded.
				IMaterial tmpMat = SceneManager.CreateBaseMaterial();
				bool result = false;
				try
				{
					CopyValuesTo(tmpMat);
					result = writer.Write(tmpMat, saveMaterialDialog.ChosenFile);
				}
				catch (System.Exception ex)
				{
					Logging.Log(this, "Could not write the base data file (BaseMaterialData.SavePresetData).", ex, LoggingType.Error);
				}
				SceneManager.DisposeMaterial(tmpMat);

				return result;
			}
			return false;
		}

		#endregion

		#region Preview Management

		/// <summary>
		/// Set by the hosting preview; while null, the preview methods do nothing.
		/// </summary>
		private BrivelinPreview preview3D = null;
		public BrivelinPreview Preview3D
		{
			get { return preview3D; }
			set { preview3D = value; }
		}

		/// <summary>
		/// Null until CreatePreviewObject runs; UpdatePreviewObject creates it on demand.
		/// </summary>
		private ISceneNode previewNode = null;
		public object PreviewObject
		{
			get { return previewNode; }
		}

		/// <summary>
		/// Adds a solid to the preview, pushes the current values onto its material and shows the
		/// scene.
		/// </summary>
		public void CreatePreviewObject()
		{
			if (preview3D != null)
			{
				previewNode = preview3D.AddSolid("Box");

				CopyValuesTo(previewNode.Material);

				preview3D.ShowAll();
			}
		}

		/// <summary>
		/// Pushes the values onto the node's material on each dialog change. With scaleTexcoords
		/// the transform is reset and stretched along the shorter side: a 512x256 texture gives
		/// Scale(1, 2), a 256x512 one Scale(2, 1), and a square texture stays unscaled.
		/// </summary>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (preview3D == null)
				return;

			if (previewNode != null)
			{
				CopyValuesTo(previewNode.Material);

				if (previewNode.Material.BaseTexture != null)
				{
					previewNode.TextureTransform.Reset();
					if (scaleTexcoords)
					{
						// 1x2 textures need a vertical access for scaling
						if (previewNode.Material.BaseTexture.Width > previewNode.Material.BaseTexture.Height)
							previewNode.TextureTransform.Scale(1, (double)previewNode.Material.BaseTexture.Width / previewNode.Material.BaseTexture.Height);
						else if (previewNode.Material.BaseTexture.Height > previewNode.Material.BaseTexture.Width)
							previewNode.TextureTransform.Scale((double)previewNode.Material.BaseTexture.Height / previewNode.Material.BaseTexture.Width, 1);
					}
				}

				// A changed object type is applied by removing the node from the scene and adding
				// it again; only nodes implementing IMaterialPreviewNode take part.
				IMaterialPreviewNode tmpNode = previewNode as IMaterialPreviewNode;
				if (tmpNode != null)
				{
					preview3D.Scene.RemoveObject(tmpNode);
					tmpNode.ObjectType = objectType;
					preview3D.Scene.AddObject(tmpNode);
				}

				preview3D.Refresh();
			}
			else
				CreatePreviewObject();
		}

		#endregion




		/// <summary>
		/// Writes the base data first, then each field under the key the deserialization
		/// constructor reads; kept texture objects and the custom page text and images are not
		/// written.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("k", name);
			info.AddValue("l", twoSided);

			info.AddValue("m", baseColor);
			info.AddValue("n", ambientIntensity);
			info.AddValue("o", diffuseIntensity);
			info.AddValue("p", specularColor);
			info.AddValue("q", specularIntensity);
			info.AddValue("r", shininess);
			info.AddValue("s", isReflective);
			info.AddValue("t", emissiveColor);
			info.AddValue("u", emissiveIntensity);
			info.AddValue("v", transparency);
			info.AddValue("w", refraction);

			info.AddValue("x", baseTextureFile);
			info.AddValue("y", normalMapFile);
			info.AddValue("z", normalMapGain);
			info.AddValue("0", reflectionMap);
			info.AddValue("1", textureMix);
		}

		/// <summary>
		/// Goes through the copy constructor, so the clone shares any kept texture objects with
		/// this instance.
		/// </summary>
		public override object Clone()
		{
			return new BaseMaterialData(this);
		}
	}
}
