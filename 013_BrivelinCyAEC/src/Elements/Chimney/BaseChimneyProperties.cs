/*
 * Holds the editable settings of a chimney element (footprint, height, flues, ventilation, an
 * optional 2D symbol, contour line style and per-storey materials) and moves them between
 * instances, serialized streams, stored dialog defaults and a 3D preview. The code builds
 * materials and texture transforms as parallel lists: one inner entry per storey GUID in
 * storyGuidList, followed by a single outer entry at the end. CreateDefaultMaterials and
 * ReadDefaults seed that layout with a Guid.Empty placeholder storey. UpdateMaterials later swaps
 * the placeholder for a real storey and rebuilds both lists when the storey set changes.
 * Serialization writes data version 3, and the deserializing constructor reads the storey list
 * only from version 1 and the symbol file only from version 3. The preview methods do nothing
 * until Preview3D is set; after that they build a BaseChimney from these properties on first use
 * and redraw it.
 */
namespace Brivelin.CyAEC.Elements.Chimney
{
	using Brivelin.CyAEC.Collections;
	using Brivelin.CyAEC.Materials;
	using Brivelin.CyCore;
	using ResourceHelper = Brivelin.CyAEC.ResourceHelper;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyCore.Serialization;
	using Brivelin.CyCore.V2D;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Collections;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Attributes;
	using Brivelin.PrilaZo.Configuration;
	using Brivelin.Preview;
	using System;
	using System.Collections.Generic;
	using System.Runtime.Serialization;
	using System.Windows.Forms;

	[Serializable]
	public class BaseChimneyProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		/// <summary>
		/// Shared instance built with the parameterless constructor, so it carries no materials;
		/// being a public static field, a change made through it is seen by every user of Empty.
		/// </summary>
		public static BaseChimneyProperties Empty = new BaseChimneyProperties();

		/// <summary>
		/// Parallel to the materials list: index i holds the texture transform for material i, with
		/// the outer material's transform last; the creating constructor starts it with two entries
		/// to match the inner and outer default materials.
		/// </summary>
		private Transform3DList textureTransform;

		private LineProperties lineProps;
		/// <summary>
		/// Storey GUIDs for the inner materials, in the same order as those materials; Guid.Empty
		/// marks a placeholder storey that UpdateMaterials replaces with the first real storey.
		/// </summary>
		private GuidCollList storyGuidList;
		private bool fixedHeight;
		private V2DObjectList symbol;
		private double width;
		private double depth;
		private double height;
		private double ridgeHeight;
		private double rotation;
		private double flueDimension;
		private bool withVentilation;
		private double ventilationWidth;
		private int fluesCount;
		private bool useSymbol;
		private string symbolFile;

		/// <summary>
		/// ReadDefaults walks these values in declared order, so ChimneyInner maps to material
		/// index 0 and ChimneyOuter to index 1; each name is appended to ResourceHelper.strMaterial
		/// to look up the default material name.
		/// </summary>
		public enum ChimneyMaterial
		{
			ChimneyInner, ChimneyOuter
		};

		public enum ChimneyTexture
		{
			Outer, Inner
		};

		/// <summary>
		/// Copied by CopyValuesTo but not written by GetObjectData, so a deserialized instance
		/// holds 0 rather than the -1 set by the creating constructor.
		/// </summary>
		private int defaultMaterialStoryID;
		private Preview.BrivelinPreview preview3D;
		/// <summary>
		/// Chimney built from these properties for the preview; once created it is reused and
		/// updated rather than rebuilt.
		/// </summary>
		private BaseChimney previewObject;

		/// <summary>
		/// Initialise the instance.
		/// </summary>
		public BaseChimneyProperties()
			: this(false)
		{
		}

		/// <summary>
		/// Initialise the instance.
		/// </summary>
		public BaseChimneyProperties(bool createDefaultMaterials)
			: base(typeof(BaseChimney), 0)
		{
			//	data version 3
			DataVersion = 3;

			fixedHeight = false;
			width = 0.6;
			depth = 0.6;
			fluesCount = 1;
			useSymbol = false;
			flueDimension = 0.4;
			withVentilation = false;
			ventilationWidth = 0.1;
			storyGuidList = new GuidCollList();
			// storyGuidList must already exist at this point, because CreateDefaultMaterials
			// appends a Guid.Empty placeholder storey for the inner material.
			if (createDefaultMaterials)
			{
				CreateDefaultMaterials();
			}
			lineProps = new LineProperties();
			textureTransform = new Transform3DList();
			// Two transforms, one for the inner and one for the outer default material, keep this
			// list the same length as the default materials list.
			textureTransform.Add(new Transform3D());
			textureTransform.Add(new Transform3D());
			symbolFile = string.Empty;
			defaultMaterialStoryID = -1;
		}

		/// <summary>
		/// Copy Constructor.
		/// </summary>
		/// <param name="source"></param>
		public BaseChimneyProperties(BaseChimneyProperties source) : base(source)
		{
			// The base constructor has already run with source by this point; this check guards
			// the CopyValuesFrom call.
			if (source == null)
			{
				throw new BaseArgumentNullException("source", "BaseChimneyProperties.BaseChimneyProperties");
			}

			//	copy values from source
			CopyValuesFrom(source);
		}

		/// <summary>
		/// Geserialiseerde constructor.
		/// </summary>
		/// <param name="info">Opzoekinformatie</param>
		/// <param name="context">streamcontext</param>
		protected BaseChimneyProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Keys must match those written in GetObjectData; note that the line style is stored
			// under "lineProperties", not under the field name.
			fixedHeight = (bool)info.GetValue("fixedHeight", typeof(bool));
			width = (double)info.GetValue("width", typeof(double));
			depth = (double)info.GetValue("depth", typeof(double));
			height = (double)info.GetValue("height", typeof(double));
			ridgeHeight = (double)info.GetValue("ridgeHeight", typeof(double));
			rotation = (double)info.GetValue("rotation", typeof(double));
			lineProps = (LineProperties)info.GetValue("lineProperties", typeof(LineProperties));
			fluesCount = (int)info.GetValue("fluesCount", typeof(int));
			useSymbol = (bool)info.GetValue("useSymbol", typeof(bool));
			flueDimension = (double)info.GetValue("flueDimension", typeof(double));
			withVentilation = (bool)info.GetValue("withVentilation", typeof(bool));
			textureTransform = (Transform3DList)info.GetValue("textureTransform", typeof(Transform3DList));
			ventilationWidth = (double)info.GetValue("ventilationWidth", typeof(double));
			symbol = (V2DObjectList)info.GetValue("symbol", typeof(V2DObjectList));

			// The storey list is only read from version 1 and the symbol file from version 3. For
			// older streams the storey list starts empty and the symbol file stays null.
			if (DataVersion >= 1)
			{
				storyGuidList = (GuidCollList)info.GetValue("storyGuidList", typeof(GuidCollList));
			}
			else
			{
				storyGuidList = new GuidCollList();
			}

			if (DataVersion >= 3)
			{
				symbolFile = (string)info.GetValue("symbolFile", typeof(string));
			}
		}

		/// <summary>
		/// Copies every chimney field into another BaseChimneyProperties after the base values.
		/// Line properties, transforms, storey list and symbol get new containers built from this
		/// instance's rather than the same references. The preview fields are not copied.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			// cannot copy to itself
			if (destination == this)
			{
				return;
			}

			BaseChimneyProperties props = destination as BaseChimneyProperties;
			if (props == null)
			{
				throw new BaseArgumentException("destination is not of type " + typeof(BaseChimneyProperties).Name, "destination");
			}

			//	copy base stuff
			base.CopyValuesTo(destination);

			//	copy this stuff
			props.FixedHeight = fixedHeight;
			props.Width = width;
			props.Depth = depth;
			props.Height = height;
			props.RidgeHeight = ridgeHeight;
			props.Rotation = rotation;
			props.FlueDimension = flueDimension;
			props.WithVentilation = withVentilation;
			props.FluesCount = fluesCount;
			props.useSymbol = useSymbol;

			props.VentilationWidth = ventilationWidth;

			// copy this stuff
			props.lineProps = new LineProperties(this.lineProps);
			props.textureTransform = new Transform3DList(this.textureTransform);
			props.defaultMaterialStoryID = defaultMaterialStoryID;
			props.storyGuidList = (GuidCollList)storyGuidList.Clone();
			if (symbol != null)
			{
				props.symbol = new V2DObjectList(symbol);
			}
			else
			{
				props.symbol = null;
			}
			props.symbolFile = symbolFile;
		}

		/// <summary>
		/// Adds no pages itself: it raises the adding and then the added event with the same
		/// argument object so handlers supply the pages, and it returns true unconditionally.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventArgs);
			FireAddedDialogPages(eventArgs);
			return true;
		}

		/// <summary>
		/// Loads stored dialog defaults from the configuration category. Each missing or null
		/// option falls back to the value the constructor uses; for example, a missing width gives
		/// 0.6. With no category, it only recreates the default materials and returns false.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			CyConfigOption configOption;
			bool result = true;

			try
			{
				if (configCategory != null)
				{
					configOption = configCategory.Options["fixedHeight"];
					if (configOption != null && configOption.Value != null)
					{
						fixedHeight = (bool)configOption.Value;
					}
					else
					{
						fixedHeight = false;
					}

					configOption = configCategory.Options["width"];
					if (configOption != null && configOption.Value != null)
					{
						width = (double)configOption.Value;
					}
					else
					{
						width = 0.6;
					}

					configOption = configCategory.Options["depth"];
					if (configOption != null && configOption.Value != null)
					{
						depth = (double)configOption.Value;
					}
					else
					{
						depth = 0.6;
					}

					configOption = configCategory.Options["fluesCount"];
					if (configOption != null && configOption.Value != null)
					{
						fluesCount = (int)configOption.Value;
					}
					else
					{
						fluesCount = 1;
					}

					configOption = configCategory.Options["flueDimension"];
					if (configOption != null && configOption.Value != null)
					{
						flueDimension = (double)configOption.Value;
					}
					else
					{
						flueDimension = 0.4;
					}

					configOption = configCategory.Options["withVentilation"];
					if (configOption != null && configOption.Value != null)
					{
						withVentilation = (bool)configOption.Value;
					}
					else
					{
						withVentilation = false;
					}

					configOption = configCategory.Options["useSymbol"];
					if (configOption != null && configOption.Value != null)
					{
						useSymbol = (bool)configOption.Value;
					}
					else
					{
						useSymbol = false;
					}

					configOption = configCategory.Options["symbolFile", true];
					if (configOption != null)
					{
						symbolFile = (string)configOption.Value;
						// The loaded symbol replaces the current one only when the loader returns
						// one; otherwise symbolFile changes while the previous symbol stays.
						PersistentSymbol symbol = new SymbolLoader().LoadSymbol(symbolFile);
						if (symbol != null)
						{
							this.symbol = symbol.V2DObjects;
						}
					}
					else
					{
						symbolFile = string.Empty;
					}

					configOption = configCategory.Options["ventilationWidth"];
					if (configOption != null && configOption.Value != null)
					{
						ventilationWidth = (double)configOption.Value;
					}
					else
					{
						ventilationWidth = 0.1;
					}

					// Read component transform
					configOption = configCategory.Options["textureTransform1"];
					// textureTransform1 and textureTransform2 map to list indexes 0 and 1, so the
					// list must still hold at least two entries here.
					if (configOption != null && configOption.Value != null)
					{
						Matrix4 matrix = (Matrix4)configOption.Value;
						textureTransform[0].Matrix = matrix;
					}
					else
					{
						// set identical transformation
						textureTransform[0].Matrix = Matrix4.identityMatrix;
					}

					configOption = configCategory.Options["textureTransform2"];
					if (configOption != null && configOption.Value != null)
					{
						Matrix4 matrix = (Matrix4)configOption.Value;
						textureTransform[1].Matrix = matrix;
					}
					else
					{
						// set identical transformation
						textureTransform[1].Matrix = Matrix4.identityMatrix;
					}

					Array materialValues;
					Materials.AECMaterial material;

					materialValues = Enum.GetValues(typeof(ChimneyMaterial));
					// Existing materials are dropped and the storey list is reset to one
					// placeholder, giving the default layout: the inner material for a Guid.Empty
					// storey at index 0 and the outer material at index 1.
					DisposeAndClearMaterials();
					// Placeholder storey for the inner material, replaced by UpdateMaterials.
					storyGuidList = new GuidCollList();
					storyGuidList.Add(Guid.Empty);
					for (int n = 0; n < materialValues.Length; n++)
					{
						//	get material
						material = AECManager.UserMaterials[this.UniqueTypeDescription, this.subType, n] as AECMaterial;
						if (material == null)
						{
							material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(ResourceHelper.strMaterial + materialValues.GetValue(n).ToString()), false, true);
						}
						this.Materials.Add(material);
					}
				}
				else
				{
					this.CreateDefaultMaterials();
					result = false;
				}
			}
			catch { }
			return result;
		}

		/// <summary>
		/// Writes the current values back into the configuration category. It then stores each
		/// material as a user material under this type's description, sub-type 0 and its list
		/// index, which is where ReadDefaults looks for an instance of sub-type 0. Returns the
		/// outcome of persisting the configuration, or false when there is no category.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool result;
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory != null)
			{
				CyConfigOption configOption = configCategory.Options["fixedHeight", true];
				if (configOption != null && configOption.Value != null)
				{
					// Unlike the options below, fixedHeight is written only when its option
					// already holds a value.
					configOption.Value = fixedHeight;
				}

				configOption = configCategory.Options["width", true];
				if (configOption != null)
				{
					configOption.Value = width;
				}

				configOption = configCategory.Options["depth", true];
				if (configOption != null)
				{
					configOption.Value = depth;
				}
				configOption = configCategory.Options["fluesCount", true];
				if (configOption != null)
				{
					configOption.Value = fluesCount;
				}
				configOption = configCategory.Options["flueDimension", true];
				if (configOption != null)
				{
					configOption.Value = flueDimension;
				}
				configOption = configCategory.Options["withVentilation", true];
				if (configOption != null)
				{
					configOption.Value = withVentilation;
				}
				configOption = configCategory.Options["useSymbol", true];
				if (configOption != null)
				{
					configOption.Value = useSymbol;
				}
				configOption = configCategory.Options["ventilationWidth", true];
				if (configOption != null)
				{
					configOption.Value = ventilationWidth;
				}

				configOption = configCategory.Options["symbolFile", true];
				if (configOption != null)
				{
					configOption.Value = symbolFile;
				}
				configOption = configCategory.Options["textureTransform1", true];
				if (configOption != null)
				{
					configOption.Value = textureTransform[0].Matrix;
				}
				configOption = configCategory.Options["textureTransform2", true];
				if (configOption != null)
				{
					configOption.Value = textureTransform[1].Matrix;
				}

				configOption = configCategory.Options["materials", true];
				for (int i = 0; i < materials.Count; i++)
				{
					AECManager.UserMaterials.Add(new AECMaterialContainerElement(this.UniqueTypeDescription, 0, i, materials[i] as AECMaterial));
				}
				// The user material store is written before the configuration is persisted, so
				// materials are saved even when PersistChanges reports false.
				AECManager.UserMaterials.Write();
				result = configCategory.Configuration.PersistChanges();
			}
			else
			{
				result = false;
			}
			return result;
		}

		public BrivelinPreview Preview3D
		{
			get { return preview3D; }
			set { preview3D = value; }
		}

		public object PreviewObject
		{
			get
			{
				return previewObject;
			}
		}

		/// <summary>
		/// Builds the preview chimney on first use, then replaces the whole scene with a freshly
		/// created visualization of it and shows everything.
		/// </summary>
		public void CreatePreviewObject()
		{
			if (preview3D == null)
			{
				return;
			}

			if (previewObject == null)
			{
				previewObject = new BaseChimney(null, Parent as BaseChimney, this);
			}

			preview3D.Scene.ClearScene();
			preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
			preview3D.ShowAll();
		}

		/// <summary>
		/// On later calls the existing chimney takes the changed data through ApplyDataToObject.
		/// Its current visualization is then fetched with GetVisualizationObject, rather than
		/// created anew, before the scene is redrawn.
		/// </summary>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (preview3D == null)
			{
				return;
			}

			if (previewObject == null)
			{
				previewObject = new BaseChimney(null, Parent as BaseChimney, this);
			}
			else
			{
				bool hasChanged = previewObject.ApplyDataToObject(this, eventArgs);
			}
			preview3D.Scene.ClearScene();
			preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
			preview3D.Refresh();
		}

		public override object Clone()
		{
			return new BaseChimneyProperties(this);
		}

		/// <summary>
		/// Serialisatie
		/// </summary>
		/// <param name="info">Te opslaan informatie</param>
		/// <param name="context">Stream-Context</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			//	data version
			DataVersion = 3;

			// DataVersion is set before the base call; the deserializing constructor compares it
			// with 1 and 3 to decide whether storyGuidList and symbolFile are present, so any
			// field added later needs a higher version and a matching check there.
			base.GetObjectData(info, context);

			// write textureTransform
			info.AddValue("textureTransform", textureTransform);

			//	save members
			info.AddValue("fixedHeight", fixedHeight);
			info.AddValue("width", width);
			info.AddValue("depth", depth);
			info.AddValue("height", height);
			info.AddValue("ridgeHeight", ridgeHeight);
			info.AddValue("rotation", rotation);
			info.AddValue("lineProperties", lineProps);
			info.AddValue("fluesCount", fluesCount);
			info.AddValue("useSymbol", useSymbol);
			info.AddValue("flueDimension", flueDimension);
			info.AddValue("withVentilation", withVentilation);
			info.AddValue("ventilationWidth", ventilationWidth);
			info.AddValue("symbol", symbol);

			//	data version 1
			info.AddValue("storyGuidList", storyGuidList);

			// data version 3
			info.AddValue("symbolFile", symbolFile);
		}

		public override void OnDeserialization(object sender)
		{
			base.OnDeserialization(sender);
		}

		/// <summary>
		/// Replaces any materials with the database defaults for the inner and outer chimney, inner
		/// first. The inner material is paired with a Guid.Empty entry that is appended to
		/// storyGuidList rather than replacing its contents. No storey entry is added if the inner
		/// material cannot be created.
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			if (materials.Count > 0)
			{
				materials.DisposeVisuMaterials();
				materials.Clear();
			}

			Materials.AECMaterial material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(ResourceHelper.strMaterial + ChimneyMaterial.ChimneyInner.ToString()), false, true);
			if (material != null)
			{
				int index = materials.Add(material);
				storyGuidList.Add(Guid.Empty);
			}

			material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(ResourceHelper.strMaterial + ChimneyMaterial.ChimneyOuter.ToString()), false, true);
			if (material != null)
			{
				int index = materials.Add(material);
			}
		}

		/// <summary>
		/// Rebuilds the inner materials and texture transforms to follow a new storey list,
		/// matching by storey GUID so each storey keeps its material and transform wherever it
		/// moves. For example, with storyGuidList [Empty] and stories [A, B], the placeholder first
		/// becomes A. A then keeps material 0 and transform 0, B gets a new default inner material
		/// and a new Transform3D, and the old outer pair is appended last, giving three entries
		/// each.
		/// </summary>
		public void UpdateMaterials(Brivelin.CyCore.Collections.GuidCollList stories)
		{
			// A placeholder first storey adopts the first new storey so that its material is kept
			// instead of replaced; this reads stories[0], so stories must not be empty here.
			if (storyGuidList.Count > 0)
			{
				if (storyGuidList[0] == Guid.Empty)
				{
					storyGuidList[0] = stories[0];
				}
			}
			// Identical storey lists, with the same length and the same GUID at every position,
			// leave everything unchanged.
			if (stories.Count == storyGuidList.Count)
			{
				for (int i = 0; i < stories.Count; i++)
				{
					if (stories[i] != storyGuidList[i])
					{
						break;
					}
					else if (i == stories.Count - 1)
					{
						return;
					}
				}
			}

			AECMaterialList newMaterials = new AECMaterialList();
			Transform3DList newTransforms = new Transform3DList();

			for (int i = 0; i < stories.Count; i++)
			{
				if (storyGuidList.Count >= i + 1)
				{
					if (stories[i] == storyGuidList[i])
					{
						newMaterials.Add(materials[i]);
						newTransforms.Add(textureTransform[i]);
						continue;
					}
				}
				// A storey found at another position reuses that position's material and
				// transform, which handles reordered storeys.
				int index = storyGuidList.IndexOf(stories[i]);
				if (index >= 0)
				{
					int index2 = newMaterials.Add(materials[index]);
					newTransforms.Add(textureTransform[index]);
				}
				else
				{
					Materials.AECMaterial material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(ResourceHelper.strMaterial + ChimneyMaterial.ChimneyInner.ToString()), false, true);
					if (material != null)
					{
						int index3 = newMaterials.Add(material);
					}
					int index4 = newTransforms.Add(new Transform3D());
				}
			}

			//	outer material
			int index5 = newMaterials.Add(materials[materials.Count - 1]);
			int index6 = newTransforms.Add(textureTransform[textureTransform.Count - 1]);

			//	remove materials
			for (int i = 0; i < materials.Count; i++)
			{
				if (!newMaterials.Contains(materials[i]))
				{
					IDisposable removedMaterial = materials[i] as IDisposable;
					materials.Remove(materials[i]);
					if (removedMaterial != null)
					{
						removedMaterial.Dispose();
					}
					i--;
				}
			}
			materials = newMaterials;
			textureTransform = newTransforms;
			// The caller's list is stored as it is, not copied.
			storyGuidList = stories;
		}

		#region Properties
		/// <summary>User flag whether height is fixed</summary>
		[AssignableProperty(typeof(ResourceHelper), "strFixedHeight", AssignablePropertyType.Simple)]
		public bool FixedHeight
		{
			get { return fixedHeight; }
			set { fixedHeight = value; }
		}

		/// <summary>Width of symbol</summary>
		[AssignableProperty(typeof(ResourceHelper), "strWidth", AssignablePropertyType.Simple)]
		public double Width
		{
			get { return width; }
			set { width = value; }
		}

		/// <summary>Depth of symbol</summary>
		[AssignableProperty(typeof(ResourceHelper), "strDepth", AssignablePropertyType.Simple)]
		public double Depth
		{
			get { return depth; }
			set { depth = value; }
		}

		/// <summary>Absolute height of symbol</summary>
		[AssignableProperty(typeof(ResourceHelper), "strHeight", AssignablePropertyType.Simple)]
		public double Height
		{
			get { return height; }
			set { height = value; }
		}

		/// <summary>Height of symbol's ridge (relative to symbol's height)</summary>
		[AssignableProperty(typeof(ResourceHelper), "strRidgeHeight", AssignablePropertyType.Simple)]
		public double RidgeHeight
		{
			get { return ridgeHeight; }
			set { ridgeHeight = value; }
		}

		/// <summary>Rotation of symbol around z-axis</summary>
		[AssignableProperty(typeof(ResourceHelper), "strRotation", AssignablePropertyType.Simple)]
		public double Rotation
		{
			get { return rotation; }
			set { rotation = value; }
		}

		/// <summary>Dimension of the flues</summary>
		[AssignableProperty(typeof(ResourceHelper), "strFluesDimension", AssignablePropertyType.Simple)]
		public double FlueDimension
		{
			get { return flueDimension; }
			set { flueDimension = value; }
		}

		/// <summary>Flag whether ventilation is displayed</summary>
		[AssignableProperty(typeof(ResourceHelper), "strVentilation", AssignablePropertyType.Simple)]
		public bool WithVentilation
		{
			get { return withVentilation; }
			set { withVentilation = value; }
		}

		/// <summary>Widht of ventilation</summary>
		public double VentilationWidth
		{
			get { return ventilationWidth; }
			set { ventilationWidth = value; }
		}

		/// <summary>Number of flues</summary>
		[AssignableProperty(typeof(ResourceHelper), "strFluesCount", AssignablePropertyType.Simple)]
		public int FluesCount
		{
			get { return fluesCount; }
			set { fluesCount = value; }
		}


		/// <summary>Flag whether given symbol is used</summary>
		[AssignableProperty(typeof(ResourceHelper), "strShowSymbol", AssignablePropertyType.Simple)]
		public bool UseSymbol
		{
			get { return useSymbol; }
			set { useSymbol = value; }
		}

		/// <summary>Line properties of contour lines</summary>
		[AssignableProperty(typeof(ResourceHelper), "strContourLineProps", AssignablePropertyType.Element)]
		public LineProperties LineProps
		{
			get { return lineProps; }
		}

		/// <summary>
		/// Transformation matrix of the material components (i.e. chimney pane and cap).
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strTextureTransform", AssignablePropertyType.List)]
		public override Transform3DList TextureTransformList
		{
			// Returns the live list, so callers that change it change this instance; its entries
			// line up with the materials list, outer last.
			get { return textureTransform; }
		}

		public V2DObjectList Symbol
		{
			get { return symbol; }
			set { symbol = value; }
		}

		[AssignableProperty(typeof(ResourceHelper), "strSymbol", AssignablePropertyType.Simple)]
		public string SymbolFile
		{
			get { return symbolFile; }
			// Setting the file also loads it; if loading yields no symbol, the previous Symbol is
			// kept while SymbolFile changes.
			set
			{
				symbolFile = value;
				PersistentSymbol symbol = new SymbolLoader().LoadSymbol(symbolFile);
				if (symbol != null)
				{
					this.symbol = symbol.V2DObjects;
				}
			}
		}

		public int DefaultMaterialStoryID
		{
			get { return this.defaultMaterialStoryID; }
			set { this.defaultMaterialStoryID = value; }
		}

		#endregion
	}
}
