/*
 * Stores the settings from which a TerrainElementTerrace is built: an outline polygon, line and
 * fill styles, a texture transform and the inherited material list. Instances are copied through
 * the copy constructor, CopyValuesTo and Clone, and persisted through the serialization
 * constructor and GetObjectData with matching keys. ReadDefaults and WriteDefaults move the
 * texture matrix, styles and first material between this object, a configuration category and the
 * shared user material store. With a preview attached, the preview methods build a
 * TerrainElementTerrace directly on this object and redraw the scene. The texture transform
 * instance doubles as the sole entry of texTransformList, so it is changed in place.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements.Terrain;
using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Summary description for TerrainElementTerraceProperties.
	/// </summary>
	[Serializable]
	public class TerrainElementTerraceProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		/// <summary>
		/// Outline handed to the terrace, which reverses a counter-clockwise outline on a copy; the
		/// setter stores the caller's instance without cloning.
		/// </summary>
		private Poly3							poly;
		private BrivelinPreview		preview3D;
		/// <summary>
		/// Created lazily by the preview methods and bound to this very object; it is neither
		/// copied nor serialized.
		/// </summary>
		private TerrainElementTerrace previewObject;
		private LineProperties		lineProps;
		private FillProperties		fillProps;
		private bool							editInDialog;
		/// <summary>
		/// Kept as the one entry of texTransformList; replacing this reference would leave the list
		/// pointing at the old transform.
		/// </summary>
		private Transform3D				texTransform;

		/// <summary>
		/// After the main constructor, adds a 2 by 3 rectangle around the origin at z 0, so a
		/// default terrace has an area of 6.
		/// </summary>
		public TerrainElementTerraceProperties() : this(false)
		{
			this.poly.Points.Add(new Vector3(-1.0, 1.5, 0.0));
			this.poly.Points.Add(new Vector3(1.0, 1.5, 0.0));
			this.poly.Points.Add(new Vector3(1.0, -1.5, 0.0));
			this.poly.Points.Add(new Vector3(-1.0, -1.5, 0.0));
		}

		/// <summary>
		/// The outline starts empty; default materials are created only when requested.
		/// </summary>
		public TerrainElementTerraceProperties(bool createDefaultMaterials) : base(typeof(TerrainElementTerrace), 0)
		{
			this.poly						= new Poly3();
			this.preview3D			= null;
			this.previewObject	= null;
			this.lineProps			= new LineProperties(LineProperties.Default);
			this.fillProps			= new FillProperties(FillProperties.Empty);
			this.editInDialog		= false;
			this.texTransform		= new Transform3D();
			this.texTransformList.Add(this.texTransform);

			if (createDefaultMaterials)
				this.CreateDefaultMaterials();
		}

		/// <summary>
		/// Creates independent copies of the polygon, styles and texture transform; the preview
		/// fields start out null.
		/// </summary>
		public TerrainElementTerraceProperties(TerrainElementTerraceProperties source) : base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException(A.PP.L(4575), A.PP.L(47303));

			this.poly						= (Poly3) source.poly.Clone();
			this.lineProps			= new LineProperties(source.lineProps);
			this.fillProps			= new FillProperties(source.fillProps);
			this.editInDialog		= source.editInDialog;
			this.texTransform		= new Transform3D(source.texTransform);
			this.texTransformList.Add(this.texTransform);
		}

		/// <summary>
		/// The keys mirror GetObjectData. editInDialog is not stored and comes back false, and the
		/// restored transform is added to the list because the list is not stored.
		/// </summary>
		protected TerrainElementTerraceProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
			this.poly						= (Poly3) info.GetValue(A.PP.L(46621), typeof(Poly3));
			this.lineProps			= (LineProperties) info.GetValue(A.PP.L(32272), typeof(LineProperties));
			this.fillProps			= (FillProperties) info.GetValue(A.PP.L(46630), typeof(FillProperties));
			this.texTransform		= (Transform3D) info.GetValue(A.PP.L(44924), typeof(Transform3D));
			this.texTransformList.Add(this.texTransform);
		}



		///////////////////////////////////////////////////////////////////////////
		// BaseObjectProperties implementation ////////////////////////////////////

		/// <summary>
		/// Our implementation asserts that the destination parameter is of type TerrainElementTerraceProperties and
		/// then copies all values from this to the given destination object.
		/// </summary>
		/// <param name="destination"></param>
		/// <returns></returns>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException(A.PP.L(4369));

			// if the destination is really our local object, then do nothing
			if (destination == this)
				return;

			// A destination of a different type yields null and is rejected by the null check.
			TerrainElementTerraceProperties dstProps = destination as TerrainElementTerraceProperties;
			if (dstProps == null)
				throw new BaseArgumentException(A.PP.L(47139), A.PP.L(4369));

			// first call the parent implementation
			base.CopyValuesTo(destination);

			// Only the polygon is replaced; styles and texture transform are copied into the
			// destination's own objects, which keeps its texTransformList entry valid.
			dstProps.poly			= (Poly3) this.poly.Clone();

			this.lineProps.CopyValuesTo(dstProps.lineProps);
			this.fillProps.CopyValuesTo(dstProps.fillProps);

			dstProps.editInDialog	= this.editInDialog;
			this.texTransform.CopyValuesTo(dstProps.texTransform);
		}



		///////////////////////////////////////////////////////////////////////////
		// ICyDialogPageProvider interface implementation /////////////////////////

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// Raises the before and after events so that listeners can add pages; the result is
			// always true.
			AddDialogPagesEventArgs eventArgs	= new AddDialogPagesEventArgs(args);

			this.FireAddingDialogPages(eventArgs);

			// nothing to do, because the base class has no dialog pages

			this.FireAddedDialogPages(eventArgs);

			return true;
		}



		///////////////////////////////////////////////////////////////////////////
		// ICyDialogDefaultsProvider interface implementation /////////////////////

		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// False only when no category is supplied; neither style read changes the result.
			bool success							= true;
			CyConfigCategory category	= eventArgs.ConfigCategory;
			
			if (category != null)
			{
				CyConfigOption option;

				// Without a stored matrix the transform falls back to identity, so an earlier
				// setting is not kept.
				option = category.Options[A.PP.L(44924)];
				if (option != null && option.Value != null)
				{
					Matrix4 defaultTransform = (Matrix4) option.Value;
					this.texTransform.Matrix	= defaultTransform;
				}
				else
					this.texTransform.Matrix	= Matrix4.identityMatrix;

				this.lineProps.ReadDefaults(eventArgs);
				bool fillSuccess						= this.fillProps.ReadDefaults(eventArgs);

				// The material stored by WriteDefaults for this type under indices 0, 0 takes
				// priority over a database default.
				AECMaterial mat = AECManager.UserMaterials[this.UniqueTypeDescription, 0, 0];
				if (mat == null)
					mat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(A.PP.L(47254)), false, true);
				// Replaces any existing materials so that Material reports this one.
				if (mat != null)
				{
					this.DisposeAndClearMaterials();
					this.materials.Add(mat);
				}
			}
			else
				success = false;

			// Runs even without a category, so the list ends with a material whenever the database
			// can supply one.
			if (this.materials.Count == 0)
				this.CreateDefaultMaterials();

			return success;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category	= eventArgs.ConfigCategory;
			if (category == null)
				return false;

			CyConfigOption option;

			// Requested with the second indexer argument set to true, unlike in ReadDefaults; the
			// matrix is written only if an option comes back.
			option = category.Options[A.PP.L(44924), true];
			if (option != null)
				option.Value	= this.texTransform.Matrix;

			this.lineProps.WriteDefaults(eventArgs);
			this.fillProps.WriteDefaults(eventArgs);

			// Store user selected materials for re-use
			AECManager.UserMaterials.Add(new AECMaterialContainerElement(this.UniqueTypeDescription, 0, 0, materials[0] as AECMaterial));
			// Writes the user material store after the first material has been added for this
			// type.
			AECManager.UserMaterials.Write();

			// Returns whether the configuration persisted its changes.
			return category.Configuration.PersistChanges();
		}



		///////////////////////////////////////////////////////////////////////////
		// ICyDialogPreviewProvider interface implementation //////////////////////

		public BrivelinPreview Preview3D
		{
			get {return this.preview3D;}
			set {this.preview3D = value;}
		}

		public object PreviewObject
		{
			get {return this.previewObject;}
		}

		public Transform3D TextureTransform
		{
			get {return texTransform;}
		}

		public IAECMaterial Material
		{
			get
			{
				// An empty list yields AECMaterial.Default.
				if (this.Materials.Count > 0)
					return this.Materials[0];
				else
					return AECMaterial.Default;
			}
		}

		/// <summary>
		/// Without a preview nothing happens. Otherwise the terrace is built once through its
		/// internal constructor, which adds this object itself, and the scene is replaced with a
		/// new visualization.
		/// </summary>
		public void CreatePreviewObject()
		{
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
					this.previewObject	= new TerrainElementTerrace(this);

				this.preview3D.Scene.ClearScene();
				this.preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
				this.preview3D.ShowAll();
			}
		}

		/// <summary>
		/// The first call creates the terrace, and later calls apply the dialog change to it. The
		/// scene is rebuilt only for ValueChanged, from the terrace's current visualization.
		/// </summary>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
					this.previewObject	= new TerrainElementTerrace(this);
				else
					this.previewObject.ApplyDataToObject(this, eventArgs);

				if (eventArgs.Reason == DialogChangeReason.ValueChanged)
				{
					this.preview3D.Scene.ClearScene();
					this.preview3D.Scene.AddObject(this.previewObject.GetVisualizationObject());
					this.preview3D.ShowAll();
					this.preview3D.Refresh();
				}
			}
		}



		///////////////////////////////////////////////////////////////////////////
		// CyClonable implementation //////////////////////////////////////////////

		public override object Clone()
		{
			// Uses the copy constructor, so nothing mutable is shared with the clone.
			return new TerrainElementTerraceProperties(this);
		}



		///////////////////////////////////////////////////////////////////////////
		// ISerializable image implementation /////////////////////////////////////

		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);

			// Uses the same keys that the serialization constructor reads; the texture key is also
			// the configuration option name.
			info.AddValue(A.PP.L(46621), this.poly);
			info.AddValue(A.PP.L(32272), this.lineProps);
			info.AddValue(A.PP.L(46630), this.fillProps);
			info.AddValue(A.PP.L(44924), this.texTransform);
		}



		///////////////////////////////////////////////////////////////////////////
		// Properties /////////////////////////////////////////////////////////////

		public Poly3 Poly
		{
			get {return this.poly;}
			set {this.poly = value;}
		}

		public LineProperties LineProps
		{
			get {return lineProps;}
		}

		public FillProperties FillProps
		{
			get {return fillProps;}
		}

		public bool EditInDialog
		{
			get {return editInDialog;}
			set {editInDialog = value;}
		}

		public override Transform3DList TextureTransformList
		{
			// The single-entry list holding texTransform.
			get {return this.texTransformList;}
		}



		///////////////////////////////////////////////////////////////////////////
		// Methods ////////////////////////////////////////////////////////////////

		private readonly Transform3DList texTransformList = new Transform3DList(1);

		public override void CreateDefaultMaterials()
		{
			// Visual materials are disposed before clearing. If the database returns no material,
			// the list stays empty.
			if (this.materials.Count > 0)
			{
				this.materials.DisposeVisuMaterials();
				this.materials.Clear();
			}
			AECMaterial concreteMaterial = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(A.PP.L(47254)), false, true);
			if (concreteMaterial != null)
			{
				this.materials.Add(concreteMaterial);
			}
		}
	}
}
