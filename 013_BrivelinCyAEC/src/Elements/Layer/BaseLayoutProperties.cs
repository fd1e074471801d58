/*
 * Keeps the ordered layers of a wall, bearer, cladding, ceiling or floor build-up, with one
 * material per layer stored at the same index in the inherited Materials list. The constructor
 * seeds default layers by object type and wall subtype. The insert, swap and remove methods change
 * layers and materials together, refresh the dialog, and raise ThicknessChanged when the total
 * width moves. ReadDefaults and WriteDefaults map each layer to indexed config options and to user
 * materials. The preset methods load or save whole layouts through the registered layout file
 * loaders and writers. Thickness, BearingDepth and both previews are recomputed from the layer
 * widths on every call.
 */
namespace Brivelin.CyAEC.Elements.Layer
{
	using System;
	using System.IO;
	using System.Reflection;
	using System.Runtime.Serialization;
	using System.Windows.Forms;

	using Brivelin.CyCore;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyCore.V2D;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Configuration;
	using Brivelin.PrilaZo.IO;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyAEC.Collections;
	using Brivelin.CyAEC.Materials;
	using Brivelin.CyAEC.Elements.Wall;
	using ResourceHelper = Brivelin.CyAEC.ResourceHelper;

	/// <summary>
	/// Layer i in _layers pairs with Materials[i]. The mutating methods below update both lists at
	/// the same index, so changing one without the other moves materials onto the wrong layers.
	/// </summary>
	[Serializable()]
	public class BaseLayoutProperties : AECProperties,
		ICyDialogPageProvider,
		ICyDialogDefaultsProvider,
		ICyDialogPresetProvider,
		IAssignableObjectWithOptions
	{
		/// <summary>
		/// Wall subtype held as an int, or -1 when the constructor's subType lies outside the
		/// WallType range. GetCategoryName and WriteDefaults use it only when it lies inside that
		/// range.
		/// </summary>
		int _parentWallType;
		/// <summary>
		/// Index 0 is the top band in both previews and the layer AdjustLayout grows. BearingDepth
		/// counts from the last index backwards.
		/// </summary>
		BaseLayerList _layers;

		public BaseLayoutProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
			: base(baseObjectType, subType)
		{
			_parentWallType = subType;

			// GetUpperBound(0) of the values array is the member count minus one, so subtypes 0
			// through that bound are kept and anything else becomes -1.
			if (_parentWallType < 0 || _parentWallType > Enum.GetValues(typeof(WallType)).GetUpperBound(0))
				_parentWallType = -1;

			// The cast does no validation. A -1 left by the check above reaches the switches
			// below, which send values that match no case to their default branch.
			WallType wallType = (WallType)_parentWallType;

			_layers = new BaseLayerList();

			if (baseObjectType == typeof(BaseWall))
			{
				// Each wall subtype starts with its own widths. For example, CarryingInner starts
				// with one layer of 0.175, so Thickness reports 0.175 right after construction.
				switch (wallType)
				{
					case WallType.Outer:
						int id1 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(416), 0.365, LineProperties.Default));
						break;
					case WallType.CarryingInner:
						int id2 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(416), 0.175, LineProperties.Default));
						break;
					case WallType.NotCarryingInner:
						int id3 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(416), 0.115, LineProperties.Default));
						break;
					// Three layers of 0.0125, 0.075 and 0.0125 give a total thickness of 0.1.
					// Moveable below builds the same three layers.
					case WallType.LightWeight:
						int id4 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(517), 0.0125, LineProperties.Default));
						int id5 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(462), 0.075, LineProperties.Default));
						int id6 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(517), 0.0125, LineProperties.Default));
						break;
					case WallType.Moveable:
						int id7 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(517), 0.0125, LineProperties.Default));
						int id8 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(462), 0.075, LineProperties.Default));
						int id9 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(517), 0.0125, LineProperties.Default));
						break;
					case WallType.Dormer:
						int id10 = _layers.Add(new BaseLayer());
						break;
					default:
						int id11 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(416), 0.365, LineProperties.Default));
						break;
				}
			}
			else if (baseObjectType == typeof(DivideRoomWall))
			{
				int id1 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(926), 0.01, LineProperties.Default));
			}
			else if (baseObjectType == typeof(BaseBearer))
			{
				switch (wallType)
				{
					case WallType.UnderBeam:
						int id1 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(416), 0.1, LineProperties.Default));
						break;
					case WallType.UpstandBeam:
						int id2 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(416), 0.1, LineProperties.Default));
						break;
					default:
						_layers.Add(new BaseLayer(false, ResourceHelper.GetString(416), 0.1, LineProperties.Default));
						break;
				}
			}
			else if (baseObjectType == typeof(BaseInternalCladding))
			{
				// 0.0125 * 3 = 0.0375, and the second layer adds 0.0125, so a new internal
				// cladding has a total thickness of 0.05.
				double thickness = 0.0125 * 3;
				int id1 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(795), thickness, LineProperties.Default));
				int id2 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(517), 0.0125, LineProperties.Default));
			}
			else if (baseObjectType == typeof(BaseCeiling))
			{
				double thickness = 0.16;
				int id1 = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(796), thickness, LineProperties.Default));
			}
			else if (baseObjectType == typeof(BaseFloor))
			{
				// Two layers of 0.04 give a total of 0.08. CreateDefaultMaterials gives index 0
				// the Top1 floor material and index 1 the Top2 material.
				_layers.Add(new BaseLayer(false, ResourceHelper.GetString(536), 0.04, LineProperties.Default));
				_layers.Add(new BaseLayer(false, ResourceHelper.GetString(501), 0.04, LineProperties.Default));
			}
			else
			{
				BaseLayer layer = new BaseLayer();
				_layers.Add(layer);
			}

			// When false, no materials are created here. GetPreviewV2DObjects indexes Materials by
			// layer, so it needs one material per layer to be present before it runs.
			if (createDefaultMaterials == true)
				CreateDefaultMaterials();
		}

		public BaseLayoutProperties(BaseLayoutProperties source)
			: base(source)
		{
			if (source == null)
				throw new Brivelin.PrilaZo.BaseArgumentNullException("source");

			// A new list is created so the copy does not share the source's BaseLayerList
			// instance.
			_layers = new BaseLayerList();

			_layers.CopyValuesFrom(source.Layers);

			_parentWallType = source.ParentWallType;
		}

		protected BaseLayoutProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The key must match the "layers" key written in GetObjectData.
			this._layers = (BaseLayerList)info.GetValue("layers", typeof(BaseLayerList));
		}

		// event that is fired when layout changes are observable by thickness
		public event ThicknessChangedFunc ThicknessChanged;

		/// <summary>
		/// An index equal to Count appends at the end. A blank layer and a default material go in
		/// at the same index so the pairing holds. The dialog is refreshed before ThicknessChanged
		/// is raised.
		/// </summary>
		public void InsertLayer(int index)
		{
			if (index < 0 || index > _layers.Count)
				throw new Brivelin.PrilaZo.BaseInvalidOperationException("BaseLayoutProperties - Insertion index out of range");

			_layers.Insert(index, new BaseLayer());

			this.Materials.Insert(index, AECManager.MaterialDatabase.CreateMaterial(
				AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultMaterialDirectory), false, true));

			this.FireUpdateDialog(null);

			if (ThicknessChanged != null)
				ThicknessChanged(new ThicknessChangedEventArgs(this.Thickness));
		}

		/// <summary>
		/// Duplicates the layer at index and places the copy at newIndex. On an empty list both
		/// indices are ignored: one 0.1 layer is added and given a default material instead. For
		/// example, with [A, B], index 0 and newIndex 2 give [A, B, A'].
		/// </summary>
		public void InsertLayerFromIndex(int index, int newIndex)
		{
			if (_layers.Count == 0)
			{
				int id = _layers.Add(new BaseLayer(false, ResourceHelper.GetString(479), 0.1, LineProperties.Default));
				CreateDefaultMaterials();
			}
			else
			{
				if (index < 0 || index >= _layers.Count)
					throw new Brivelin.PrilaZo.BaseInvalidOperationException("BaseLayoutProperties - Insertion index out of range");

				// newIndex is checked against the count before the insert, so Count itself is
				// allowed and means append.
				if (newIndex < 0 || newIndex > _layers.Count)
					throw new Brivelin.PrilaZo.BaseInvalidOperationException("BaseLayoutProperties - Insertion index out of range");

				// The source layer is read before Insert runs, so it is the layer at index even
				// when newIndex is less than or equal to index.
				_layers.Insert(newIndex, new BaseLayer(_layers[index]));

				// Materials has not shifted yet, so Materials[index] is still the material of the
				// copied layer. If the materials were inserted first, a newIndex at or below index
				// would clone the wrong material.
				this.Materials.Insert(newIndex, (AECMaterial)((ICloneable)Materials[index]).Clone());
			}

			this.FireUpdateDialog(null);

			if(ThicknessChanged != null)
				ThicknessChanged(new ThicknessChangedEventArgs(this.Thickness));
		}

		/// <summary>
		/// A swap leaves the sum of widths unchanged, so only the dialog refresh is fired and
		/// ThicknessChanged is not raised.
		/// </summary>
		public void SwapLayer(int index1, int index2)
		{
			if (index1 < 0 || index1 >= _layers.Count || index2 < 0 || index2 >= _layers.Count)
				throw new Brivelin.PrilaZo.BaseInvalidOperationException("BaseLayoutProperties - Swap index out of range");

			// exchange properties
			BaseLayer oldLayer = _layers[index1];
			_layers[index1] = _layers[index2];
			_layers[index2] = oldLayer;

			// exchange materials
			IAECMaterial mat1 = this.Materials[index1];
			IAECMaterial mat2 = this.Materials[index2];

			// Both materials are already held in locals before index2 is cleared, so neither is
			// lost when the two slots are reassigned.
			this.Materials[index2] = null;

			this.Materials[index1] = mat2;
			this.Materials[index2] = mat1;

			this.FireUpdateDialog(null);
		}

		/// <summary>
		/// Removing the last remaining layer is allowed and leaves an empty layout with a Thickness
		/// of 0.
		/// </summary>
		public void RemoveLayer(int index)
		{
			if (index < 0 || index >= _layers.Count)
				throw new Brivelin.PrilaZo.BaseInvalidOperationException("BaseLayoutProperties - Removal index out of range");

			_layers.RemoveAt(index);
			this.Materials.RemoveAt(index);

			this.FireUpdateDialog(null);

			if (ThicknessChanged != null)
				ThicknessChanged(new ThicknessChangedEventArgs(this.Thickness));
		}

		/// <summary>
		/// Call this if the layout changes (eg. layer width) to update
		/// the thickness. Fires the ThicknessChanged event.
		/// </summary>
		public void UpdateLayoutChanges()
		{
			// fire event
			if (ThicknessChanged != null)
				ThicknessChanged(new ThicknessChangedEventArgs(this.Thickness));
			else
				this.FireUpdateDialog(null);
		}

		/// <summary>
		/// Growing adds the whole difference to the first layer. Shrinking scales every layer by
		/// the same ratio. For example, with widths 0.2 and 0.1 (total 0.3), a target of 0.4 makes
		/// the first layer 0.3, while a target of 0.15 halves both layers to 0.1 and 0.05. This
		/// method does not raise ThicknessChanged.
		/// </summary>
		public void AdjustLayout(double newThickness)
		{
			double oldThickness = this.Thickness;

			// A target near the current total returns early, which also skips the dialog refresh.
			if (Brivelin.CyMath.Util.NearEqual(oldThickness, newThickness))
				return;

			if (oldThickness < newThickness && _layers.Count > 0)
			{
				// grow the first layer
				_layers[0].Width += newThickness - oldThickness;
			}
			else
			{
				// scale down all layers
				for (int i = 0; i < _layers.Count; i++)
					_layers[i].Width *= newThickness / oldThickness;
			}

			this.FireUpdateDialog(null);
		}

		/// <summary>
		/// Draws the layout into the square from -1 to 1, stacking bands downward from y = 1.
		/// Because scale is 2 / total, the band heights sum to 2. For example, widths 0.3 and 0.1
		/// give a scale of 5, so the first band spans 1 to -0.5 and the second spans -0.5 to -1.
		/// </summary>
		public V2DObjectList GetPreviewV2DObjects()
		{
			V2DObjectList frag = new V2DObjectList();

			double fullWidth = this.Thickness;
			double scale = 2.0 / fullWidth;

			// fillI advances once per layer, which keeps each band's fill in step with the
			// material at the same index.
			int fillI = 0;
			V2DPolygon layerPoly;

			double rollingY = 1; // top edge of the current layer.

			double height = 0; // for internal workings.

			foreach (BaseLayer layer in _layers)
			{
				height = layer.Width * scale; // height of the current layer
				
				Poly2 poly2 = new Poly2();

				int i0 = poly2.Points.Add(new Vector2(-1, rollingY));
				int i1 = poly2.Points.Add(new Vector2(-1, rollingY - height));
				int i2 = poly2.Points.Add(new Vector2(1, rollingY - height));
				int i3 = poly2.Points.Add(new Vector2(1, rollingY));
				poly2.Closed = true;

				layerPoly = new V2DPolygon(new Poly2Ex(poly2),
					this.Materials[fillI].FillStyle,
					LineProperties.Empty,
					V2DObjectBehaviorFlags.MouseSensitive |
					V2DObjectBehaviorFlags.DyingOnSelect | V2DObjectBehaviorFlags.
					HideOnCreate,
					1);

				int polyIndex = (frag as V2DObjectCollList).Add(layerPoly);

				// Separators go only between bands, never below the last one, and take the line
				// style of the layer above.
				if (fillI < _layers.Count - 1)
				{
					V2DLine line = V2DLine.CreateFromLine(new Line2(-1, rollingY - height, 1, rollingY - height),
						layer.Separator, V2DObjectBehaviorFlags.MouseSensitive | V2DObjectBehaviorFlags.DyingOnSelect);
					(frag as V2DObjectCollList).Add(line);
				}

				fillI++;

				rollingY -= height;
			}

			// Thick solid style used only for the two vertical sides.
			LineProperties otherLine = new LineProperties(LineStyle.Thick);
			otherLine.PenStyle = PenStyle.Solid;

			V2DLine boundingLine;

			boundingLine = V2DLine.CreateFromLine(new Line2(-1, 1, 1, 1),
				LineProperties.Default, V2DObjectBehaviorFlags.MouseSensitive | V2DObjectBehaviorFlags.DyingOnSelect);
			(frag as V2DObjectCollList).Add(boundingLine);

			boundingLine = V2DLine.CreateFromLine(new Line2(-1, -1, 1, -1), LineProperties.Default,
				V2DObjectBehaviorFlags.MouseSensitive | V2DObjectBehaviorFlags.DyingOnSelect);
			int lineIndex = (frag as V2DObjectCollList).Add(boundingLine);

			// The vertical sides run from -1.1 to 1.1, reaching 0.1 past the top and bottom edges.
			boundingLine = V2DLine.CreateFromLine(new Line2(-1, -1.1, -1, 1.1), otherLine,
				V2DObjectBehaviorFlags.MouseSensitive | V2DObjectBehaviorFlags.DyingOnSelect);
			(frag as V2DObjectCollList).Add(boundingLine);

			boundingLine = V2DLine.CreateFromLine(new Line2(1, -1.1, 1, 1.1), otherLine,
				V2DObjectBehaviorFlags.MouseSensitive | V2DObjectBehaviorFlags.DyingOnSelect);
			(frag as V2DObjectCollList).Add(boundingLine);

			return frag;
		}

		public override string GetCategoryName(CyConfigCategoryType type)
		{
			// The stored wall subtype is used only for a BaseWall layout whose parent is a
			// BaseWall and whose subtype is in range. In every other case the subType held by the
			// base class chooses the category.
			if (base.BaseObjectType == typeof(BaseWall) && Parent != null && Parent is BaseWall
					&& _parentWallType >= 0 && _parentWallType <= Enum.GetValues(typeof(WallType)).GetUpperBound(0))
				return GlobalConfig.GetCategoryName(type, this.type, _parentWallType, this);
			else
				return GlobalConfig.GetCategoryName(type, this.type, subType, this);
		}

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new Brivelin.PrilaZo.BaseArgumentNullException("destination");

			// Copying onto itself does nothing.
			if (destination == this) // check for self-equality
				return;

			// check for same type
			BaseLayoutProperties dest = destination as BaseLayoutProperties;
			
			if(dest == null)
				throw new ArgumentException("BaseLayoutProperties - destination is not 'BaseLayoutProperties'", "destination");

			// Base values are copied first, then the layer values go into the destination's own
			// list.
			base.CopyValuesTo(destination);

			_layers.CopyValuesTo(dest._layers);
		}

		/// <summary>
		/// Raises the adding and added events without adding any pages, and always reports success.
		/// </summary>
		public virtual bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);

			this.FireAddingDialogPages(e);
			this.FireAddedDialogPages(e); // no pages

			return true;
		}
		
	#region Util

		/// <summary>
		/// A preset file named in the category takes priority: when it exists and has a layout
		/// loader, the whole layout is copied from it and the method returns true. Otherwise layers
		/// are read from options indexed 0, 1, 2 and so on, until the load-bearing option for an
		/// index is missing. The method returns false when there is no category or no layer 0 is
		/// stored.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool success = true;

			BaseLayerList list = new BaseLayerList();

			CyConfigCategory cat = eventArgs.ConfigCategory;

			if (cat != null)
			{
				// check for preset
				CyConfigOption presetOption = cat.Options[AECManager.ConfigOption_DefaultPresetFile];

				// The option is used only when it holds a string value.
				if (presetOption != null && presetOption.ValueType == CyConfigValueType.SystemString && presetOption.Value != null)
				{
					string defPresetFile = (string)presetOption.Value;

					string filePath = null;
					ILayoutLoader loader = null;

					// find loader

					IORegister register = IOManager.IORegistry[AECManager.CustomLayoutFileTypeID];

					if (register != null)
					{
						filePath = register.DefaultPaths.GetAbsolutePath(defPresetFile);
						loader = (register.FindLoaderByExtension(filePath) as ILayoutLoader);
					}

					// A missing file, path or loader falls through to reading the indexed options.
					if (string.IsNullOrEmpty(filePath) == false && File.Exists(filePath) == true && loader != null)
					{
						this.CopyValuesFrom(loader.Load(filePath));
						return true;
					}
				}

				WallType wallType = WallType.Outer;

				// restrict loading of wall types
				if (type == typeof(BaseWall) || type == typeof(BaseBearer) || type == typeof(DivideRoomWall))
					wallType = (WallType)_parentWallType;

				if ((int)wallType < 0 || (int)wallType > Enum.GetValues(typeof(WallType)).GetUpperBound(0))
					wallType = WallType.Outer;

				// Each pass reads one layer. The option names are formed by formatting prefixIndex
				// and the separator into the name templates.
				int prefixIndex = 0;
				bool keepLooping = true;

				while (keepLooping == true)
				{
					// setup reading defaults based on current values.
					BaseLayer layer = new BaseLayer();
					BaseLayer layerOld = new BaseLayer();

					// Only walls seed layerOld from the current layer at the same index. Other
					// types get a blank BaseLayer. layerOld is never null, so missing name or
					// width options take its values.
					if (type == typeof(BaseWall) && prefixIndex < _layers.Count)
						layerOld.CopyValuesFrom(_layers[prefixIndex]);

					CyConfigOption option;

					// loadBearing
					option = cat.Options[string.Format(AECManager.ConfigOption_DefaultLayerLoadBearingName,
						prefixIndex, CyConfig.DefaultPrefixIndexSeparator)];

					// no more stored layers
					if (option == null)
					{
						// When layer 0 is missing, nothing is stored, and the current layers and
						// materials stay as they were.
						if (prefixIndex == 0)
							success = false;

						keepLooping = false;
						break;
					}

					// Stored layers exist, so the old materials are dropped before new ones are added.
					if (prefixIndex == 0)
						this.DisposeAndClearMaterials();

					if (option != null && option.Value != null)
						layer.LoadBearing = (bool)option.Value;
					else // keep old value
						layer.LoadBearing = (layerOld != null) ? layerOld.LoadBearing : false;

					// name
					option = cat.Options[string.Format(AECManager.ConfigOption_DefaultLayerNameName,
						prefixIndex, CyConfig.DefaultPrefixIndexSeparator)];

					if (option != null && option.Value != null)
						layer.Name = (string)option.Value;
					else // keep old value
						layer.Name = (layerOld != null) ? layerOld.Name : ResourceHelper.GetString(416);

					// width
					option = cat.Options[string.Format(AECManager.ConfigOption_DefaultLayerWidthName,
						prefixIndex, CyConfig.DefaultPrefixIndexSeparator)];

					if (option != null && option.Value != null)
						layer.Width = (double)option.Value;
					else // keep old value
						layer.Width = (layerOld != null) ? layerOld.Width : 0.365;

					// separator
					eventArgs.PrefixIndex = prefixIndex;
					layer.Separator.ReadDefaults(eventArgs);

					// material
					AECMaterial mat = (AECMaterial)AECManager.UserMaterials[UniqueTypeDescription, BaseObjectSubType, prefixIndex];

					// use built in materials if userMaterials has no matching element
					if (mat == null)
						mat = AECManager.MaterialDatabase.CreateMaterial(
							AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultLayerMaterialDirectory), false, true);

					if(keepLooping == true)
					{
						// Materials are appended here even though the layers are replaced only
						// later. The old materials were removed at index 0, so the indices of
						// materials and layers stay paired.
						int matIndex = this.Materials.Add(mat);

						// add layer
						list.Add(layer);
					}

					prefixIndex++;
				}
			}
			else
				success = false;

			// The layers are replaced only when at least layer 0 was read. A failed read keeps the
			// current list.
			if (success == true)
			{
				// copy the value into list from local settings (this should not be null)
				_layers.Clear();
				_layers.AddRange(list);
			}

			// Adds default materials for any layers that still lack one, for example after a
			// failed read with materials already cleared elsewhere.
			if (Materials.Count < _layers.Count)
				CreateDefaultMaterials();

			return success;
		}

		/// <summary>
		/// Rewrites the category from scratch. Each layer gets its load-bearing, name and width
		/// options, plus its separator's options, created on demand by the true flag. It also gets
		/// a user material entry. The user materials file is written, and the result of persisting
		/// the configuration is returned.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cat = eventArgs.ConfigCategory;

			if (cat == null)
				return false;

			// Clearing first removes options for layer indices that no longer exist, so
			// ReadDefaults stops at the current layer count.
			cat.Options.Clear();

			CyConfigOption option = null;

			for (int i = 0; i < _layers.Count; i++)
			{
				option = cat.Options[string.Format(AECManager.ConfigOption_DefaultLayerLoadBearingName, i,
					CyConfig.DefaultPrefixIndexSeparator), true];

				if (option != null)
					option.Value = _layers[i].LoadBearing;

				option = cat.Options[string.Format(AECManager.ConfigOption_DefaultLayerNameName, i,
					CyConfig.DefaultPrefixIndexSeparator), true];

				if (option != null)
					option.Value = _layers[i].Name;

				option = cat.Options[string.Format(AECManager.ConfigOption_DefaultLayerWidthName, i,
					CyConfig.DefaultPrefixIndexSeparator), true];

				if (option != null)
					option.Value = _layers[i].Width;

				// write layer separator
				eventArgs.PrefixIndex = i;
				bool andThenDoWrite = _layers[i].Separator.WriteDefaults(eventArgs);

				// add material
				if (_parentWallType >= 0 && _parentWallType <= Enum.GetValues(typeof(WallType)).GetUpperBound(0))
				{
					AECManager.UserMaterials.Add(
						new AECMaterialContainerElement(
							this.UniqueTypeDescription,
							_parentWallType,
							i,
							this.Materials[i] as AECMaterial)
					);
				}
				else
				{
					AECManager.UserMaterials.Add(
						new AECMaterialContainerElement(
							this.UniqueTypeDescription,
							base.BaseObjectSubType,
							i,
							this.Materials[i] as AECMaterial)
					);
				}
			}

			AECManager.UserMaterials.Write();

			return cat.Configuration.PersistChanges();
		}

		/// <summary>
		/// When IsEnev is true nothing changes. Otherwise the materials are cleared, values from a
		/// freshly built layout for the same type and subtype are copied in, and stored defaults or
		/// a preset from the category then override them if present.
		/// </summary>
		public void InitPresetData()
		{
			if (Brivelin.CyCore.Application.Version.IsEnev == true)
				return;

			// remove materials
			this.DisposeAndClearMaterials();

			this.CopyValuesFrom(new BaseLayoutProperties(base.BaseObjectType, base.BaseObjectSubType, true));
			CyDialogDefaultsEventArgs e = new CyDialogDefaultsEventArgs();
			e.ConfigCategory = GlobalConfig.Categories[this.GetCategoryName(CyConfigCategoryType.DefaultData)];
			this.ReadDefaults(e);

			this.FireUpdateDialog(null);
		}

		/// <summary>
		/// Returns true without loading when IsEnev is true. It returns false when no layout
		/// register exists, when the dialog is cancelled, or when the chosen loader is not an
		/// ILayoutLoader.
		/// </summary>
		public bool LoadPresetData()
		{
			if (Brivelin.CyCore.Application.Version.IsEnev == true)
				return true;

			IORegister layoutRegister = IOManager.IORegistry[AECManager.CustomLayoutFileTypeID];

			if (layoutRegister == null)
				return false;

			CyOpenFileDialog dlg = new CyOpenFileDialog(AECManager.CustomLayoutFileTypeID, layoutRegister.Loaders)
			{
				InitialFolder = new FileSystemFolder(layoutRegister.DefaultPaths.GetDefaultPath())
			};

			if (DialogResult.OK == dlg.ShowDialog())
			{
				ILayoutLoader loader = (dlg.ChosenLoader as ILayoutLoader);

				if (loader == null)
					return false;

				BaseLayoutProperties layoutData = loader.Load(dlg.ChosenFile);

				CopyValuesFrom(layoutData);

				this.FireUpdateDialog(null);

				return true;
			}

			return false;
		}

		/// <summary>
		/// Mirrors LoadPresetData. When a file is chosen, the result is that of the chosen
		/// ILayoutWriter.
		/// </summary>
		public bool SavePresetData()
		{
			if (Brivelin.CyCore.Application.Version.IsEnev == true)
				return true;

			IORegister layoutRegister = IOManager.IORegistry[AECManager.CustomLayoutFileTypeID];

			if (layoutRegister == null)
				return false;

			CySaveFileDialog dlg = new CySaveFileDialog(AECManager.CustomLayoutFileTypeID, layoutRegister.Writers)
			{
				InitialFolder = new FileSystemFolder(layoutRegister.DefaultPaths.GetDefaultPath())
			};

			if (DialogResult.OK == dlg.ShowDialog())
			{
				ILayoutWriter writer = (dlg.ChosenWriter as ILayoutWriter);

				if (writer == null)
					return false;

				return writer.Write(this, dlg.ChosenFile);
			}

			return false;
		}
	#endregion

	#region Cloning / Serialization

		/// <summary>
		/// Cloning goes through the copy constructor, so layers land in a new list.
		/// </summary>
		public override object Clone()
		{
			return new BaseLayoutProperties(this);
		}

		/// <summary>
		/// The key "layers" must match the one read by the serialization constructor.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("layers", this._layers);
		}

		public override void OnDeserialization(object sender)
		{
			base.OnDeserialization(sender);
			// The layer list is passed this layout as the sender, after the base class has
			// finished its own pass.
			_layers.OnDeserialization(this);
		}

	#endregion

	#region Properties

		/// <summary>
		/// Gets / sets the collection of layout layers.
		/// </summary>
		public BaseLayerList Layers
		{
			get { return _layers; }
			// Replacing the list does not touch Materials, so the caller keeps the per-index
			// pairing.
			set { _layers = value; }
		}

		/// <summary>
		/// A preview of the layer build-up: a band a layer across the image, as high as its share
		/// of the thickness, in its material's fill colour, with a line between the layers.
		/// </summary>
		public System.Drawing.Image CreatePreviewImage(int width, int height)
		{
			// Each side is at least 1 pixel. Bands are sized by their share of the thickness:
			// widths 0.3 and 0.1 on a 100-pixel image give bands of 75 and 25 pixels. A layer
			// without an AECMaterial is filled light grey.
			System.Drawing.Bitmap image = new System.Drawing.Bitmap(Math.Max(1, width), Math.Max(1, height));
			using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(image))
			{
				g.Clear(System.Drawing.Color.White);
				double total = Thickness;
				float y = 0;
				// With a total of 0 or less, the loop does not run and the image stays plain
				// white.
				for (int i = 0; i < _layers.Count && total > 0; i++)
				{
					float h = (float)(_layers[i].Width / total * image.Height);
					AECMaterial mat = i < Materials.Count ? Materials[i] as AECMaterial : null;
					using (System.Drawing.SolidBrush brush = new System.Drawing.SolidBrush(mat != null ? mat.FillStyle.FillColor : System.Drawing.Color.LightGray))
						g.FillRectangle(brush, 0, y, image.Width, h);
					// The black line is drawn at the top edge of each band, after its fill.
					g.DrawLine(System.Drawing.Pens.Black, 0, y, image.Width, y);
					y += h;
				}
			}
			return image;
		}

		/// <summary>
		/// Gets the total thickness of the wall layout.
		/// </summary>
		public double Thickness
		{
			get
			{
				// An empty layout has a thickness of 0.
				double thickness = 0;

				foreach (BaseLayer layer in _layers)
				{
					thickness += layer.Width;
				}

				return thickness;
			}
		}

		/// <summary>
		/// Gets the depth of the load bearing layout.
		/// </summary>
		public double BearingDepth
		{
			get
			{
				// Sums widths from the last layer backwards and stops at the first layer that is
				// not load-bearing. For example, [no 0.1, yes 0.2, yes 0.15] gives 0.35, and [yes
				// 0.2, no 0.1, yes 0.1] gives 0.1.
				double depth = 0;
				int i = _layers.Count - 1;

				for (; i >= 0; i--)
				{
					if (_layers[i].LoadBearing == false)
						break;

					depth += _layers[i].Width;
				}

				return depth;
			}
		}

		/// <summary>
		/// Gets / sets the type of wall that contains this layout.
		/// (if type is WallType).
		/// </summary>
		public int ParentWallType
		{
			get { return _parentWallType; }
			set { _parentWallType = value; }
		}
	#endregion

	#region Style/Dialog

		/// <summary>
		/// Existing materials are kept. A material is appended only for each layer index at or
		/// beyond the current Materials count, taken from the default directory for the object
		/// type. For floors, index 0 gets the Top1 material and later layers get Top2. Bearers use
		/// the general directory and have their fill emptied.
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			for (int i = 0; i < _layers.Count; i++)
			{
				if (this.Materials.Count <= i)
				{
					AECMaterial mat;

					if (base.BaseObjectType == typeof(BaseWall))
					{
						mat = AECManager.MaterialDatabase.CreateMaterial(
							AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultWallMaterialDirectory), false, true);
					}
					else if (base.BaseObjectType == typeof(BaseCeiling))
					{
						mat = AECManager.MaterialDatabase.CreateMaterial(
							AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultCeilingMaterialDirectory), false, true);
					}
					else if (base.BaseObjectType == typeof(BaseFloor))
					{
						if (i == 0)
							mat = AECManager.MaterialDatabase.CreateMaterial(
								AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultFloorMaterialTop1Directory), false, true);
						else
							mat = AECManager.MaterialDatabase.CreateMaterial(
								AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultFloorMaterialTop2Directory), false, true);
					}
					else if (base.BaseObjectType == typeof(BaseInternalCladding))
					{
						mat = AECManager.MaterialDatabase.CreateMaterial(
							AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultInternalCladdingMaterialDirectory), false, true);
					}
					else
					{
						mat = AECManager.MaterialDatabase.CreateMaterial(
							AECManager.MaterialDatabase.GetDefaultMaterialName(AECManager.DefaultMaterialDirectory), false, true);
					}

					if (mat != null)
					{
						// fix the bearer fillstyle (which shows upon selection to render details)
						if (base.BaseObjectType == typeof(BaseBearer))
							mat.FillStyle.FillStyle = FillStyle.Empty;

						int matIndex = this.Materials.Add(mat);
					}
				}
			}
		}

		/// <summary>
		/// Updates the value of the referenced property changed.
		/// </summary>
		/// <param name="propertyInfo">The updated property.</param>
		/// <param name="optionsControl">The updated property's dialog control.</param>
		public void SettingValue(PropertyInfo propertyInfo, UserControl optionsControl)
		{
			// Applies only when the parent is a BaseWall. RelatedWallSide is reset to Centre and
			// then replaced by the control's SelectedIndex if the control is a
			// WallThicknessOptionsControl.
			if (optionsControl == null)
				return;

			BaseWall supportingObj = this.Parent as BaseWall;

			if (supportingObj == null)
				return;

			// default value
			supportingObj.Props.RelatedWallSide = (int)Brivelin.CyAEC.VisObjects.WallThicknessFeedbackVisObject.RelatedWallSideType.Centre;

			// option value
			WallThicknessOptionsControl control = optionsControl as WallThicknessOptionsControl;

			if (control != null)
				supportingObj.Props.RelatedWallSide = control.SelectedIndex;
		}

		/// <summary>
		/// Updates the control value of the referenced property to its' object-value.
		/// </summary>
		/// <param name="propertyInfo">The property changed.</param>
		/// <param name="optionsControl">The property's dialog control.</param>
		public void SetValue(PropertyInfo propertyInfo, UserControl optionsControl)
		{
			// Pushes the layer-sum Thickness into the parent wall's properties when the control is
			// a WallThicknessOptionsControl.
			if (optionsControl == null)
				return;

			BaseWall supportingObj = this.Parent as BaseWall;

			if (supportingObj == null)
				return;

			// option value
			if (optionsControl is WallThicknessOptionsControl)
				supportingObj.Props.Thickness = this.Thickness;
		}

	#endregion
	}

	/// <summary>
	/// Carries the total layer thickness computed at the moment the event was raised.
	/// </summary>
	public class ThicknessChangedEventArgs
	{
		double _thickness;

		public ThicknessChangedEventArgs(double thickness)
		{
			_thickness = thickness;
		}

		public double Thickness
		{
			get { return _thickness; }
			set { _thickness = value; }
		}
	}
}
