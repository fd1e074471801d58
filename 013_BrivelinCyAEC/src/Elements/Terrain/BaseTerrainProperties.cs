using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC.Controls;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI;
using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Dialog data (properties) of a terrain.
	/// </summary>
	[Serializable()]
	public class BaseTerrainProperties : AECProperties, ICyDialogPageProvider, Brivelin.CyGUI.Base.ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		#region Constructor/Destructor
		/// <summary>
		/// Constructor
		/// </summary>
		public BaseTerrainProperties()
			: this(true)
		{
		}

		/// <summary>
		/// TransformList for BasePutty Properties, maintains + y vertical transform
		/// </summary>
		readonly private Transform3DList texTransformList = new Transform3DList(2);
		/// <summary>
		/// Constructor
		/// </summary>
		public BaseTerrainProperties(bool createDefaultMaterials)
			: base(typeof(BaseTerrain), 0)
		{
			// These are the built-in defaults. ReadDefaults uses others when options are absent:
			// height 1, and transX and transY 1.
			autoHeight = true;
			width = 100;
			depth = 100;
			height = 0.1;
			transX = 0;
			transY = 0;
			texTransformBase = new Transform3D();
			texTransformTop = new Transform3D();
			lineProps = new LineProperties(LineProperties.Default);
			segments = 25;

			// The list holds base then top, in that order, matching material indices 0 and 1. It
			// holds the same instances as the fields, so changes made through the list reach the
			// fields.
			texTransformList.Add(texTransformBase);
			texTransformList.Add(texTransformTop);

			if (createDefaultMaterials)
			{
				CreateDefaultMaterials();
			}
		}
		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="source"></param>
		public BaseTerrainProperties(BaseTerrainProperties source)
			: base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException("this", "source");

			autoHeight = source.autoHeight;
			width = source.width;
			depth = source.depth;
			height = source.height;
			transX = source.transX;
			transY = source.transY;
			texTransformBase = new Transform3D(source.texTransformBase);
			texTransformTop = new Transform3D(source.texTransformTop);
			lineProps = new LineProperties(source.lineProps);
			segments = source.segments;

			// The list is filled with the new copies, not the source's instances.
			texTransformList.Add(texTransformBase);
			texTransformList.Add(texTransformTop);
		}
		/// <summary>
		/// Serialization constructor
		/// </summary>
		protected BaseTerrainProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			autoHeight = (bool)info.GetValue("autoHeight", typeof(bool));
			width = (double)info.GetValue("width", typeof(double));
			depth = (double)info.GetValue("depth", typeof(double));
			height = (double)info.GetValue("height", typeof(double));
			transX = (double)info.GetValue("transX", typeof(double));
			transY = (double)info.GetValue("transY", typeof(double));
			texTransformBase = (Transform3D)info.GetValue("texTransformBase", typeof(Transform3D));
			texTransformTop = (Transform3D)info.GetValue("texTransformTop", typeof(Transform3D));
			lineProps = (LineProperties)info.GetValue("lineProps", typeof(LineProperties));
			segments = (int)info.GetValue("segments", typeof(int));
			// Stored values below MIN_SEGMENTS are raised to it on load. For example, 4 becomes
			// 10.
			if (segments < MIN_SEGMENTS)
				segments = MIN_SEGMENTS;
			texTransformList.Add(texTransformBase);
			texTransformList.Add(texTransformTop);
		}
		#endregion

		#region ICyDialogData overrides
		/// <summary>
		/// Overrides <see cref="ICyDialogData.CopyValuesTo"/>.
		/// </summary>
		/// <param name="destination">the destination</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");
			if (destination == this)
				return;

			// Other CyDialogData types are rejected with an exception, not skipped.
			BaseTerrainProperties dest = (BaseTerrainProperties)destination as BaseTerrainProperties;
			if (dest == null)
				throw new BaseArgumentException("CopyValuesTo failed (destination is not of type BaseTerrainProperties).", "destination");

			// base type: (AEC dialog data is handled in base)
			base.CopyValuesTo(destination);

			// Simple types:
			dest.autoHeight = autoHeight;
			dest.width = width;
			dest.depth = depth;
			dest.height = height;
			dest.transX = transX;
			dest.transY = transY;
			// IClonables and streams:
			texTransformBase.CopyValuesTo(dest.texTransformBase);
			texTransformTop.CopyValuesTo(dest.texTransformTop);
			lineProps.CopyValuesTo(dest.lineProps);
			dest.segments = segments;
		}
		#endregion

		#region ICyDialogPageProvider Members
		/// <summary>
		/// ICyDialogPageProvider implementation
		/// fires events 'AfterAddingDialogPages' and 'AfterAddedDialogPages'.
		/// </summary>
		/// <param name="args"></param>
		/// <returns></returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs myArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(myArgs);
			FireAddedDialogPages(myArgs);

			return true;
		}
		#endregion

		#region ICyDialogDefaults Members

		/// <summary>
		/// Overrides <see cref="ICyDialogDefaults.ReadDefaults"/>.
		/// </summary>
		/// <param name="eventArgs">the event arguments</param>
		/// <returns>true, if successfull, otherwise false</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool retVal = true;
			CyConfigCategory cfgCategory = eventArgs.ConfigCategory;

			if (cfgCategory != null)
			{
				// Each option is used only when present and non-null; otherwise a fixed default is
				// set, so missing settings never keep the previous values.
				CyConfigOption cfgOpt = cfgCategory.Options["autoHeight"];
				if (cfgOpt != null && cfgOpt.Value != null)
					autoHeight = (bool)cfgOpt.Value;
				else
					autoHeight = true;

				cfgOpt = cfgCategory.Options["width"];
				if (cfgOpt != null && cfgOpt.Value != null)
					width = (double)cfgOpt.Value;
				else
					width = 100;

				cfgOpt = cfgCategory.Options["depth"];
				if (cfgOpt != null && cfgOpt.Value != null)
					depth = (double)cfgOpt.Value;
				else
					depth = 100;
				
				cfgOpt = cfgCategory.Options["height"];
				if (cfgOpt != null && cfgOpt.Value != null)
					height = (double)cfgOpt.Value;
				else
					height = 1;

				cfgOpt = cfgCategory.Options["transX"];
				if (cfgOpt != null && cfgOpt.Value != null)
					transX = (double)cfgOpt.Value;
				else
					transX = 1;
				
				cfgOpt = cfgCategory.Options["transY"];
				if (cfgOpt != null && cfgOpt.Value != null)
					transY = (double)cfgOpt.Value;
				else
					transY = 1;

				// line properties  
				lineProps.ReadDefaults(eventArgs);

				cfgOpt = cfgCategory.Options["texTransformBase"];
				if (cfgOpt != null && cfgOpt.Value != null)
				{
					Matrix4 matrix = (Matrix4)cfgOpt.Value;
					texTransformBase.Matrix = matrix;
				}
				else
					texTransformBase.Matrix = Matrix4.identityMatrix;

				cfgOpt = cfgCategory.Options["texTransformTop"];
				if (cfgOpt != null && cfgOpt.Value != null)
				{
					Matrix4 matrix = (Matrix4)cfgOpt.Value;
					texTransformTop.Matrix = matrix;
				}
				else
					texTransformTop.Matrix = Matrix4.identityMatrix;

				cfgOpt = cfgCategory.Options["segments"];
				if (cfgOpt != null && cfgOpt.Value != null)
					segments = (int)cfgOpt.Value;
				else
					segments = 25;

				// The minimum segment count is enforced for both configured and default values.
				if (segments < MIN_SEGMENTS)
					segments = MIN_SEGMENTS;

				// Materials from UI
				AECMaterial mat = AECManager.UserMaterials[UniqueTypeDescription, 0, 0];
				if (mat == null)
				{
					mat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("BaseMaterial"), false, true);
				}
				// Any existing materials are disposed and cleared first, so the base and top
				// materials always land at indices 0 and 1.
				DisposeAndClearMaterials();
				int retVal1 = materials.Add(mat);

				mat = AECManager.UserMaterials[UniqueTypeDescription, 0, 1];
				if (mat == null)
				{
					mat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("TopMaterial"), false, true);
				}
				int retVal2 = materials.Add(mat);
			}
			else
				retVal = false;

			// When there is no config category nothing is read; default materials are created so
			// the base and top slots still get filled.
			if (materials.Count == 0)
			{
				CreateDefaultMaterials();
			}


			return retVal;
		}

		/// <summary>
		/// Overrides <see cref="ICyDialogDefaults.WriteDefaults"/>.
		/// </summary>
		/// <param name="eventArgs">the event arguments</param>
		/// <returns>true, if successfull, otherwise false</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cfgCategory = eventArgs.ConfigCategory;

			if (cfgCategory == null)
				return false;

			CyConfigOption cfgOpt = cfgCategory.Options["autoHeight", true];
			if (cfgOpt != null)
				cfgOpt.Value = autoHeight;

			cfgOpt = cfgCategory.Options["width", true];
			if (cfgOpt != null)
				cfgOpt.Value = width;

			cfgOpt = cfgCategory.Options["depth", true];
			if (cfgOpt != null)
				cfgOpt.Value = depth;

			cfgOpt = cfgCategory.Options["height", true];
			if (cfgOpt != null)
				cfgOpt.Value = height;

			cfgOpt = cfgCategory.Options["transX", true];
			if (cfgOpt != null)
				cfgOpt.Value = transX;

			cfgOpt = cfgCategory.Options["transY", true];
			if (cfgOpt != null)
				cfgOpt.Value = transY;

			lineProps.WriteDefaults(eventArgs);

			cfgOpt = cfgCategory.Options["texTransformBase", true];
			if (cfgOpt != null)
				cfgOpt.Value = texTransformBase.Matrix;

			cfgOpt = cfgCategory.Options["texTransformTop", true];
			if (cfgOpt != null)
				cfgOpt.Value = texTransformTop.Matrix;

			cfgOpt = cfgCategory.Options["segments", true];
			if (cfgOpt != null)
				cfgOpt.Value = segments;

			// This assumes at least two materials; indices 0 and 1 are written as base and top.
			AECManager.UserMaterials.Add(new AECMaterialContainerElement(
				UniqueTypeDescription,
				0,
				0,
				materials[0] as AECMaterial));

			AECManager.UserMaterials.Add(new AECMaterialContainerElement(
				UniqueTypeDescription,
				0,
				1,
				materials[1] as AECMaterial));

			AECManager.UserMaterials.Write();

			// The result reflects only whether the config persisted, not the user material write.
			return cfgCategory.Configuration.PersistChanges();
		}
		#endregion

		#region ICyDialogPreviewProvider Members
		/// <summary>
		/// Overrides <see cref="ICyDialogPreviewProvider.Preview3D"/>.
		/// </summary>
		public BrivelinPreview Preview3D
		{
			get
			{
				return preview3D;
			}
			set
			{
				preview3D = value;
			}
		}

		/// <summary>
		/// Overrides <see cref="ICyDialogPreviewProvider.PreviewObject"/>.
		/// </summary>
		public object PreviewObject
		{
			get
			{
				return previewObject;
			}
		}

		/// <summary>
		/// Overrides <see cref="ICyDialogPreviewProvider.CreatePreviewObject"/>.
		/// </summary>
		public void CreatePreviewObject()
		{
			if (preview3D != null)
			{
				if (previewObject == null)
				{
					// The preview terrain is built once from these properties and reused
					// afterwards.
					previewObject = new BaseTerrain(this);
				}

				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());

				preview3D.ShowAll();
			}
		}

		/// <summary>
		/// Overrides <see cref="ICyDialogPreviewProvider.UpdatePreviewObject"/>.
		/// </summary>
		/// <param name="eventArgs"></param>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (preview3D != null)
			{
				if (previewObject == null)
					previewObject = new BaseTerrain(this);
				else
				{
					// The existing preview object takes the changed dialog data instead of being
					// recreated.
					bool retVal = previewObject.ApplyDataToObject(this, eventArgs);
				}

				// The scene is cleared so only the current preview object is shown.
				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.GetVisualizationObject());

				preview3D.Refresh();
			}
		}
		#endregion

		#region Public members
		/// <summary>
		/// Clone method
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			return new BaseTerrainProperties(this);
		}


		/// <summary>
		/// Serializes the object
		/// </summary>
		/// <param name="info">the serialization info</param>
		/// <param name="context">the streaming context</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("autoHeight", autoHeight);
			info.AddValue("width", width);
			info.AddValue("depth", depth);
			info.AddValue("height", height);
			info.AddValue("transX", transX);
			info.AddValue("transY", transY);
			info.AddValue("lineProps", lineProps);
			info.AddValue("texTransformBase", texTransformBase);
			info.AddValue("texTransformTop", texTransformTop);
			info.AddValue("segments", segments);
		}
		#endregion
		#region Properties
		/// <summary>
		/// See data member for explanation.
		/// </summary>
		public bool AutoHeight
		{
			get
			{
				return autoHeight;
			}
			set
			{
				autoHeight = value;
			}
		}

		/// <summary>
		/// See data member for explanation.
		/// </summary>
		public double Width
		{
			get
			{
				return width;
			}
			set
			{
				width = value;
			}
		}

		/// <summary>
		/// See data member for explanation.
		/// </summary>
		public double Depth
		{
			get
			{
				return depth;
			}
			set
			{
				depth = value;
			}
		}

		/// <summary>
		/// See data member for explanation.
		/// </summary>
		public double Height
		{
			get
			{
				return height;
			}
			set
			{
				height = value;
			}
		}

		/// <summary>
		/// See data member for explanation.
		/// </summary>
		public double TranslationX
		{
			get
			{
				return transX;
			}
			set
			{
				transX = value;
			}
		}

		/// <summary>
		/// See data member for explanation.
		/// </summary>
		public double TranslationY
		{
			get
			{
				return transY;
			}
			set
			{
				transY = value;
			}
		}
		/// <summary>
		/// Gets the line properties for file export.
		/// </summary>
		public LineProperties LineProps
		{
			get
			{
				return lineProps;
			}
		}

		/// <summary>
		/// Get the base Transform3D of texture transform list.
		/// </summary>
		public Transform3D TextureTransformBase
		{
			get
			{
				return texTransformBase;
			}
		}

		/// <summary>
		/// Get the top Transform3D of texture transform list.
		/// </summary>
		public Transform3D TextureTransformTop
		{
			get
			{
				return texTransformTop;
			}
		}

		/// <summary>
		/// Gets the Base [0] <see cref="AECMaterial"/> object.
		/// </summary>
		public IAECMaterial BaseMaterial
		{
			get
			{
				// With no materials, the shared default material is returned instead of null.
				if (this.Materials.Count > 0)
					return this.Materials[0];
				else
					return AECMaterial.Default;
			}
		}

		/// <summary>
		/// Gets the Top [1] <see cref="AECMaterial"/> object.
		/// </summary>
		public IAECMaterial TopMaterial
		{
			get
			{
				// When the top slot is missing, the base material stands in. With no materials at
				// all, the default is returned.
				if (this.Materials.Count > 1)
					return this.Materials[1];
				else
					if (this.Materials.Count > 0)
					return this.Materials[0];
				else
					return AECMaterial.Default;
			}
		}

		/// <summary>
		/// Gets and sets the number of terrain sides.
		/// </summary>
		public int Segments
		{
			get
			{
				return segments;
			}
			set
			{
				segments = value;
				// Values below MIN_SEGMENTS are raised to it, as on load and in ReadDefaults.
				if (segments < MIN_SEGMENTS)
					segments = MIN_SEGMENTS;
			}
		}
		/// <summary>
		/// Gets the texture transform list.
		/// </summary>
		public override Transform3DList TextureTransformList
		{
			get
			{
				return texTransformList;
			}
		}

		/// <summary>
		/// CreateDefaults Materials
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			// The old visual materials are disposed before the list is cleared.
			if (materials.Count > 0)
			{
				materials.DisposeVisuMaterials();
				materials.Clear();
			}

			AECMaterial mat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("BaseMaterial"), false, true);
			// A material that cannot be created is skipped, so fewer than two may be left.
			if (mat != null)
			{
				int rI = materials.Add(mat);
			}
			mat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("TopMaterial"), false, true);
			if (mat != null)
			{
				int rI = materials.Add(mat);
			}
		}
		#endregion

		#region Data members

		private bool autoHeight;
		private double width;
		private double depth;
		private double height;
		private double transX;
		private double transY;
		private Transform3D texTransformBase;
		private Transform3D texTransformTop;
		/// <summary>
		/// The preview fields are not serialized or copied; they live only with this dialog
		/// instance.
		/// </summary>
		private BrivelinPreview preview3D;
		private BaseTerrain previewObject;
		private LineProperties lineProps;

		private int segments;

		/// <summary>
		/// The lowest segment count accepted by the setter, by deserialization and by ReadDefaults.
		/// </summary>
		const int MIN_SEGMENTS = 10;

		#endregion

	}// End of class BaseTerrainProperties def.
	[Serializable()]
	abstract public class BaseTerrainShaper : AECElement
	{
		#region Constructor/Destructor
		/// <summary>
		/// Constructor 
		/// </summary>
		/// <param name="doc">The document</param>
		public BaseTerrainShaper(Document doc)
			: base(doc)
		{
		}
		/// <summary>
		/// Copy constructor 
		/// </summary>
		/// <param name="source">The source for the copy process</param>
		public BaseTerrainShaper(BaseTerrainShaper source)
			: base(source)
		{
		}
		/// <summary>
		/// Custom deserialization constructor 
		/// </summary>
		protected BaseTerrainShaper(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
		#endregion

		#region Public members
		/// <summary>
		/// Handled by aec manager intersection
		/// </summary>
		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}

		/// <summary>
		/// Get a ui typename
		/// </summary>
		/// <param name="nameCase"></param>
		/// <returns></returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.CamelCase:
					return ResourceHelper.GetString("TERRAIN_SHAPER");
				default:
					return (base.GetTypeName(nameCase));
			}
		}

		/// <summary>
		/// Get the mutation origin
		/// </summary>
		public override Vector3 GetMutationOrigin(Modifications modification)
		{
			Poly2 polygon = GetClipPoly();
			if (polygon != null)
			{
				Vector2 pp = polygon.GetCenter();
				BEnvironment environment = AECManager.GetEnvironment(Document);
				if (environment != null)
					return new Vector3(pp.x, pp.y, environment.Terrain.TopLevel);
				else
					return new Vector3(pp.x, pp.y, 0);
			}
			return new Vector3();
		}
		/// <summary>
		/// Add the toggle offsets
		/// </summary>
		public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			Poly2 polygon = GetClipPoly();
			if (polygon != null)
			{
				double top = 0;
				BEnvironment environment = AECManager.GetEnvironment(Document);
				if (environment != null)
					top = environment.Terrain.TopLevel;

				Vector3 mutationOrigin = GetMutationOrigin(modification);

				foreach (Vector2 offset in polygon.Points)
				{
					toggleOffsets.Add(new Vector3(mutationOrigin.x - offset.x, mutationOrigin.y - offset.y, mutationOrigin.z - top));
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Move method
		/// </summary>
		/// <param name="translation"></param>
		/// <param name="createUndoEntry"></param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);

			if (translation.Length > 1e-05)
			{
				BEnvironment environment = AECManager.GetEnvironment(Document);
				if (environment != null)
					environment.Terrain.TerrainObject.Rebuild(false);
			}
		}

		public override bool IsMutableBy(Modifications modification)
		{
			if ((modification & (Modifications.mStretch | Modifications.mTruncate | Modifications.mExtend | Modifications.mRotate)) != Modifications.Undefined)
				return false;

			return true;
		}
		#endregion

		/// <summary>
		/// The top level of the document's terrain, or 0 when there is no document or the
		/// document has no environment (the preview or the interpreter constructor).
		/// </summary>
		protected double TerrainTopLevel
		{
			get
			{
				if (Document == null)
					return 0.0;
				BEnvironment environment = AECManager.GetEnvironment(Document);
				if (environment != null)
					return environment.Terrain.TopLevel;
				return 0.0;
			}
		}

		public abstract Vertex3List HeightPoints
		{
			get;
		}
		public abstract BTerrain.TerrainOp CombineMode
		{
			get;
		}
		
		public virtual Poly2 GetClipPoly()
		{
			return null;
		}
	}
}
