/*
 * Stores the settings from which a TerrainElementPath is built: a 3D outline polygon, a width,
 * line and fill styles, a texture transform and the inherited material list. The copy constructor,
 * CopyValuesTo, the serialization pair and Clone move these settings between instances.
 * ReadDefaults and WriteDefaults exchange the texture matrix, width, styles and first material
 * with a configuration category and the shared user material store. When a dialog supplies a
 * preview, CreatePreviewObject and UpdatePreviewObject build a TerrainElementPath from this object
 * and redraw the preview scene. The single texture transform instance is also the only entry of a
 * list, so it is updated in place rather than replaced.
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
using Brivelin.CyApp;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Summary description for TerrainElementPathProperties.
	/// </summary>
	[Serializable]
	public class TerrainElementPathProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		/// <summary>
		/// Outline of the path in element coordinates; the copy paths hand out clones, but the Poly
		/// setter stores the caller's instance as it is.
		/// </summary>
		private Poly3							poly;
		private double						width;
		/// <summary>
		/// Preview state belongs to the open dialog only: it is neither copied nor serialized, and
		/// the preview element is created on first use.
		/// </summary>
		private BrivelinPreview		preview3D;
		private TerrainElementPath previewObject;
		private LineProperties		lineProps;
		private FillProperties		fillProps;
		private bool							editInDialog;
		/// <summary>
		/// This same instance is the sole entry of texTransformList, which is why CopyValuesTo
		/// writes into it instead of assigning a new Transform3D.
		/// </summary>
		private Transform3D				texTransform;

		/// <summary>
		/// Runs the no-materials constructor first, then adds a 2 by 3 rectangle centred on the
		/// origin at z 0 (x from -1 to 1, y from -1.5 to 1.5), so a default outline covers an area
		/// of 6.
		/// </summary>
		public TerrainElementPathProperties() : this(false)
		{
			poly.Points.Add(new Vector3(-1.0, 1.5, 0.0));
			poly.Points.Add(new Vector3(1.0, 1.5, 0.0));
			poly.Points.Add(new Vector3(1.0, -1.5, 0.0));
			poly.Points.Add(new Vector3(-1.0, -1.5, 0.0));
		}

		/// <summary>
		/// Capacity 1. Field initializers run before any constructor body, so every constructor can
		/// add its texTransform here.
		/// </summary>
		private readonly Transform3DList texTransformList = new Transform3DList(1);

		/// <summary>
		/// Leaves the polygon empty and the width at 1.0; with createDefaultMaterials true, the
		/// material list is filled from the material database through CreateDefaultMaterials.
		/// </summary>
		public TerrainElementPathProperties(bool createDefaultMaterials) : base(typeof(TerrainElementPath), 0)
		{
			this.poly						= new Poly3();
			this.width					= 1.0;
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
		/// Polygon, styles and texture transform are copied into new objects, so the copy can be
		/// edited without touching the source; the preview fields keep their null defaults.
		/// </summary>
		public TerrainElementPathProperties(TerrainElementPathProperties source) : base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException(A.PP.L(4575), A.PP.L(46969));

			this.poly						= (Poly3) source.poly.Clone();
			this.width					= source.width;
			this.lineProps			= new LineProperties(source.lineProps);
			this.fillProps			= new FillProperties(source.fillProps);
			this.editInDialog		= source.editInDialog;
			this.texTransform		= new Transform3D(source.texTransform);
			this.texTransformList.Add(this.texTransform);
		}

		/// <summary>
		/// Reads back the five values that GetObjectData writes, under the same keys; editInDialog
		/// is not among them and is therefore false after deserialization. The restored transform
		/// must be added to the list here, because the list itself is not stored.
		/// </summary>
		protected TerrainElementPathProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
			this.poly						= (Poly3) info.GetValue(A.PP.L(46621), typeof(Poly3));
			this.width					= (double) info.GetValue(A.PP.L(42840), typeof(double));
			this.lineProps			= (LineProperties) info.GetValue(A.PP.L(32272), typeof(LineProperties));
			this.fillProps			= (FillProperties) info.GetValue(A.PP.L(46630), typeof(FillProperties));
			this.texTransform		= (Transform3D) info.GetValue(A.PP.L(44924), typeof(Transform3D));
			this.texTransformList.Add(this.texTransform);
		}



		///////////////////////////////////////////////////////////////////////////
		// BaseObjectProperties implementation ////////////////////////////////////

		/// <summary>
		/// Our implementation asserts that the destination parameter is of type TerrainElementPathProperties and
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
			TerrainElementPathProperties dstProps = destination as TerrainElementPathProperties;
			if (dstProps == null)
				throw new BaseArgumentException(A.PP.L(46817), A.PP.L(4369));

			// first call the parent implementation
			base.CopyValuesTo(destination);

			// The polygon is replaced by a clone, but the styles and texture transform are copied
			// into the destination's existing objects, so its texTransformList entry still points
			// at its own transform.
			dstProps.poly			= (Poly3) this.poly.Clone();
			dstProps.width		= this.width;

			this.lineProps.CopyValuesTo(dstProps.lineProps);
			this.fillProps.CopyValuesTo(dstProps.fillProps);

			dstProps.editInDialog	= this.editInDialog;
			this.texTransform.CopyValuesTo(dstProps.texTransform);
		}



		///////////////////////////////////////////////////////////////////////////
		// ICyDialogPageProvider interface implementation /////////////////////////

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// Only raises the before and after events so that listeners can add their pages, and
			// returns true whatever they do.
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
			// The return value is false only when no category is supplied; the results of the
			// style reads do not affect it.
			bool success							= true;
			CyConfigCategory category	= eventArgs.ConfigCategory;
			
			if (category != null)
			{
				CyConfigOption option;

				// A missing option or a null value resets to the identity matrix, and below to a
				// width of 1.0, so earlier values are not kept.
				option = category.Options[A.PP.L(44924)];
				if (option != null && option.Value != null)
				{
					Matrix4 defaultTransform = (Matrix4) option.Value;
					this.texTransform.Matrix	= defaultTransform;
				}
				else
					this.texTransform.Matrix	= Matrix4.identityMatrix;

				option = category.Options[A.PP.L(42840)];
				if (option != null && option.Value != null)
					this.width = (double) option.Value;
				else
					this.width = 1.0;

				this.lineProps.ReadDefaults(eventArgs);
				bool fillSuccess						= this.fillProps.ReadDefaults(eventArgs);

				// A material that WriteDefaults stored for this type under indices 0, 0 is
				// preferred; otherwise a database default is created.
				AECMaterial mat = AECManager.UserMaterials[this.UniqueTypeDescription, 0, 0];
				if (mat == null)
					mat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(A.PP.L(46926)), false, true);
				// Replaces any existing materials so that Material reports this one.
				if (mat != null)
				{
					this.DisposeAndClearMaterials();
					this.materials.Add(mat);
				}
			}
			else
				success = false;

			// Also reached when the category is missing, so the list ends with a material whenever
			// the database can create one.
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

			// The indexer is called with true here, unlike in ReadDefaults, and a value is written
			// only when an option is returned.
			option = category.Options[A.PP.L(44924), true];
			if (option != null)
				option.Value	= this.texTransform.Matrix;

			option = category.Options[A.PP.L(42840), true];
			if (option != null)
				option.Value	= this.width;

			this.lineProps.WriteDefaults(eventArgs);
			this.fillProps.WriteDefaults(eventArgs);

			// Store user selected materials for re-use
			if (this.materials.Count > 0)
				AECManager.UserMaterials.Add(new AECMaterialContainerElement(this.UniqueTypeDescription, 0, 0, materials[0] as AECMaterial));
			// The user material store is written even when no material was added above.
			AECManager.UserMaterials.Write();

			// The result reflects only whether the configuration persisted its changes.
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
				// An empty list yields AECMaterial.Default instead of an index error.
				if (this.Materials.Count > 0)
					return this.Materials[0];
				else
					return AECMaterial.Default;
			}
		}

		/// <summary>
		/// Does nothing without a preview. Otherwise it builds the preview element once from this
		/// object and replaces the whole scene with a newly created visualization.
		/// </summary>
		public void CreatePreviewObject()
		{
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
					this.previewObject	= new TerrainElementPath(this);

				this.preview3D.Scene.ClearScene();
				this.preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
				this.preview3D.ShowAll();
			}
		}

		/// <summary>
		/// The first call creates the element, and later calls push dialog changes through
		/// ApplyDataToObject. Only ValueChanged rebuilds the scene, taking the element's current
		/// visualization rather than creating one; other reasons leave the scene as it is here.
		/// </summary>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
					this.previewObject	= new TerrainElementPath(this);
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
			// Goes through the copy constructor, so the clone owns its own polygon, styles and
			// texture transform.
			return new TerrainElementPathProperties(this);
		}



		///////////////////////////////////////////////////////////////////////////
		// ISerializable image implementation /////////////////////////////////////

		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);

			// These keys must match the serialization constructor; the texture and width keys are
			// also the ones used for the configuration options.
			info.AddValue(A.PP.L(46621), this.poly);
			info.AddValue(A.PP.L(42840), this.width);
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

		public double Width
		{
			get {return width;}
			set {width = value;}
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

		/// <summary>
		/// Exposes the single-entry list that holds texTransform, so changes made through
		/// TextureTransform are visible through it.
		/// </summary>
		public override Transform3DList TextureTransformList
		{
			get {return this.texTransformList;}
		}



		///////////////////////////////////////////////////////////////////////////
		// Methods ////////////////////////////////////////////////////////////////

		public override void CreateDefaultMaterials()
		{
			// Visual materials are disposed before the list is cleared. The list stays empty if
			// the database returns no material.
			if (this.materials.Count > 0)
			{
				this.materials.DisposeVisuMaterials();
				this.materials.Clear();
			}
			AECMaterial concreteMaterial = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(A.PP.L(46926)), true, true);
			if (concreteMaterial != null)
			{
				this.materials.Add(concreteMaterial);
			}
		}
	}
}
