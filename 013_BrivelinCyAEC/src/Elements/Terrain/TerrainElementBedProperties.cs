using System;
using Brivelin.CyCatalog;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.Preview;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Materials;
using System.Runtime.Serialization;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Summary description for TerrainElementBedProperties.
	/// </summary>
	[Serializable]
	public class TerrainElementBedProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		#region Members

		//property member variable for the terrain level path editor.
		private Poly3 poly;

		//3d preview member
		private BrivelinPreview preview3D;

		//3d preview object
		private TerrainElementBed previewObject;

		//LineProperties of the Terrain profile/outline.
		private LineProperties lineProps;

		//FillProperties of the Terrain profile.
		private FillProperties fillProps;

		// EditInDialog property.
		private bool editInDialog;

		private Transform3D texTransform;

		/// <summary>
		/// Holds exactly the one texTransform instance; the constructors add that same object, so
		/// changes made through TextureTransform also show up in the list.
		/// </summary>
		private readonly Transform3DList texTransformList = new Transform3DList(1);

		#endregion

		#region Constructors

		#region Default Constructors

		/// <summary>
		/// User Defined Default Constructor.
		/// </summary>
		public TerrainElementBedProperties() : this (false)
		{
			// Default outline is a 2 by 3 rectangle centred on the origin, listed clockwise;
			// ConstructSolidGeometry reverts it when building the element.
			int index = poly.Points.Add(new Vector3(-1.0, 1.5, 0.0));
			index = poly.Points.Add(new Vector3(1.0, 1.5, 0.0));
			index = poly.Points.Add(new Vector3(1.0, -1.5, 0.0));
			index = poly.Points.Add(new Vector3(-1.0, -1.5, 0.0));
		}
				
		/// <summary>
		/// Explicit Default Constructor.  
		/// </summary>
		/// <param name="createDefaultMaterials">Create the Default materials.</param>
		public TerrainElementBedProperties( bool createDefaultMaterials ) : base(typeof(TerrainElementBed), 0)
		{
			poly = new Poly3();
			preview3D = null;
			previewObject = null;
			lineProps = new LineProperties(LineProperties.Default);
			// New beds start with no fill.
			fillProps = new FillProperties(FillProperties.Empty);
			editInDialog = false;
			texTransform = new Transform3D();
			// The list must be given the same instance texTransform points to, or the two would
			// drift apart.
			int index = texTransformList.Add(texTransform);
			if(createDefaultMaterials)
			{
				CreateDefaultMaterials();
			}

		}

		#endregion //Default Constructors
		
		
		/// <summary>
		/// Copy Constructor for TerrainElementBedProperties.
		/// </summary>
		/// <param name="source"></param>
		public TerrainElementBedProperties(TerrainElementBedProperties source) : base(source)
		{
			if (source == null)
                throw new BaseArgumentNullException("STR_SYSTEM_MAIN_INVALID_OBJECT_COPY", "source");
			// The polygon is deep-copied so that dialog edits do not move the source bed's
			// outline. preview3D, previewObject and materials are not copied here.
			poly = source.poly.Clone() as Poly3;
			lineProps = new LineProperties(source.lineProps);
			fillProps = new FillProperties(source.fillProps);
			editInDialog = source.editInDialog;
			texTransform = new Transform3D(source.texTransform);
			int index = texTransformList.Add(texTransform);
		}

		/// <summary>
		/// Overridden constructor for serialization.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected TerrainElementBedProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			poly = (Poly3) info.GetValue("poly", typeof(Poly3));
			lineProps = (LineProperties) info.GetValue("lineProps", typeof(LineProperties));
			fillProps = (FillProperties) info.GetValue("fillProps", typeof(FillProperties));
			// editInDialog is not serialized, so it reads back as false after loading.
			texTransform = (Transform3D)info.GetValue("texTransform", typeof(Transform3D));
			texTransformList.Add(texTransform);
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// CopyValuesTo for TerrainElementBedProperties.
		/// </summary>
		/// <param name="destination">CyDialogData to copy values to.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
			if (destination == null)
                throw new BaseArgumentNullException("INVALID_POINTER");
			// Copying onto itself would clone the polygon needlessly, so it returns early.
			if (destination == this)
				return;
            TerrainElementBedProperties destProp = destination as TerrainElementBedProperties;
			if ( destProp == null )
                throw new BaseArgumentException("STR_SYSTEM_MAIN_INVALID_OBJECT_COPY", "source");
			
			base.CopyValuesTo(destination);
			
			// The polygon is replaced with a clone, but line, fill and texture settings are copied
			// into the destination's existing objects so that references held elsewhere, such as
			// the texture list, stay valid.
			destProp.poly = poly.Clone() as Poly3;
			lineProps.CopyValuesTo(destProp.lineProps);
			fillProps.CopyValuesTo(destProp.fillProps);
			destProp.editInDialog= editInDialog;
			texTransform.CopyValuesTo(destProp.texTransform);
		}
		#endregion //Public Methods

		#region Public Property Page methods

		/// <summary>
		/// Adds dialog pages.
		/// </summary>
		/// <param name="args">CyDialogPageArgs</param>
		/// <returns>True if pages were added, False otherwise.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventArgs);
			FireAddedDialogPages(eventArgs);
            return true;
		}
		#endregion //Public Property Page methods

		#region Public Read/Write Defaults methods
		/// <summary>
		/// Reads the defaults.
		/// </summary>
		/// <param name="eventArgs">CyDialogDefaultsEventArgs.</param>
		/// <returns>True if defaults were read, False otherwise.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool retVal = true;
			CyConfigCategory cat = eventArgs.ConfigCategory;
			
			// get the default configuration object
			if ( cat != null )
			{
				// texTransform DefaultValues
				CyConfigOption opt = cat.Options["TextureTransformEX"];     
				// A missing or empty option resets the texture transform to identity.
				if (opt != null && opt.Value != null)
				{
					Matrix4 matrix = (Matrix4)opt.Value;
					texTransform.Matrix = matrix;
				}
				else
				{
					texTransform.Matrix = Matrix4.identityMatrix;
				}				

				lineProps.ReadDefaults(eventArgs);

				bool fillDfRv = fillProps.ReadDefaults(eventArgs);

				// extract material.
				AECMaterial defaultMat = AECManager.UserMaterials[ this.UniqueTypeDescription, 0, 0 ];
				if( defaultMat == null )
					defaultMat = AECManager.MaterialDatabase.CreateMaterial( AECManager.MaterialDatabase.GetDefaultMaterialName( "STR_AEC_MATERIALS_FOR_BEDS" ), false, true );
				if( defaultMat != null )
				{
					// It replaces the present material rather than landing behind it.
					DisposeAndClearMaterials();
					materials.Add(defaultMat);
				}
			}
			else
				retVal = false;

			// Falls back when no configuration or no material could be found, so Material[0]
			// exists for WriteDefaults.
			if(materials.Count == 0)
			{
				CreateDefaultMaterials();
			}

			return retVal;
		}

		/// <summary>
		/// Writes the defaults to XML.
		/// </summary>
		/// <param name="eventArgs">CyDialogDefaultsEventArgs</param>
		/// <returns></returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat == null) return false;

			// texTransformList
			CyConfigOption opt = cat.Options[ "TextureTransformEX" , true];     
			if ( opt != null )
			{
				opt.Value = texTransform.Matrix;
			}

			bool ldfRv = lineProps.WriteDefaults(eventArgs);
			bool fdfRv = fillProps.WriteDefaults(eventArgs);
            if(materials.Count > 0)
            {
                AECManager.UserMaterials.Add( new AECMaterialContainerElement( UniqueTypeDescription, 0, 0, materials[0] as AECMaterial ) );
            }
			
            //Write material from the user state
            AECManager.UserMaterials.Write();

            // The stored materials are written first, then the configuration changes are
            // persisted, and that result is returned.
            return cat.Configuration.PersistChanges();
		}
		#endregion //Public Read/Write Defaults methods
	
		#region Public Properties
		
		#region Preview3D
		/// <summary>
		/// Gets or sets the Preview3D.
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
		#endregion //Preview3D

		#region PreviewObject
		/// <summary>
		/// Gets the PreviewObject.
		/// </summary>
		public Object PreviewObject
		{
			get
			{
				return previewObject;
			}
		}
		#endregion //PreviewObject

		#region TextureTransform
		/// <summary>
		/// Gets the floor texture transform.
		/// </summary>
		public Transform3D TextureTransform 
		{
			get {return texTransform;} 
		}
		#endregion //TextureTransform		

		#region TextureTransformList
		/// <summary>
		/// Access the texture transform list.
		/// </summary>
		public override Transform3DList TextureTransformList 
		{
			get {return texTransformList;} 
		}	
		#endregion //TextureTransformList

		#region Material
		/// <summary>
		/// Gets the IPPMaterial from the Materials collection.  If Materials collection
		/// is empty return the static get default IPPMaterial.
		/// </summary>
		public IAECMaterial Material
		{
			get 
			{
				// With no materials the shared default is returned rather than null.
				if (this.Materials.Count > 0)
					return this.Materials[0];
				else 
					return AECMaterial.Default;
			}
		}
		#endregion //Material
		#endregion //Public Properties
		
		#region Public Preview object methods
		/// <summary>
		/// Creates and adds a preview object to the preview3D.
		/// </summary>
		public void CreatePreviewObject()
		{
			if (preview3D != null)
			{
				if (previewObject == null)
				{
					// The preview shares this properties object, so it reflects dialog values
					// directly.
					previewObject = new TerrainElementBed(this);
				}

				preview3D.Scene.ClearScene();
                // Creates a new scene node each call, so the scene is cleared first to avoid
                // duplicates.
                preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
				preview3D.ShowAll();
			}		
		}

		/// <summary>
		/// Updates the preview object by updating reconstructing it and adding it to the scene.
		/// <see cref="MeltaBex.BaseObject3D.UpdateVisualizationObject(MeltaBex.Scene.BasicNodes.NodeData)"/>
		/// for argument eventArgs
		/// </summary>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if (preview3D != null)
			{
				if (previewObject == null)
				{
					previewObject = new TerrainElementBed(this);
				}
				else
				{
                    bool retVal = previewObject.ApplyDataToObject(this, eventArgs);
				}
				// The scene is only rebuilt on CreateObject; other reasons rely on
				// ApplyDataToObject updating the existing node in place.
				if (eventArgs.Reason == DialogChangeReason.CreateObject)
				{
					//Add stuff only if it needs to be recreated.
					preview3D.Scene.ClearScene();
                    preview3D.Scene.AddObject(previewObject.GetVisualizationObject() );
					preview3D.ShowAll();

					preview3D.Refresh();
				}
			}
		}
		#endregion //Public Preview object Methods

		#region ICyCloneable

		/// <summary>
		/// Clone method.
		/// </summary>
		/// <returns>Cloned object.</returns>
		public override object Clone()
		{
			TerrainElementBedProperties clone = new TerrainElementBedProperties(this);

			return clone;
		}
		#endregion //ICyCloneable

		#region ISerializable Members

		/// <summary>
		/// Serializes object to stream.
		/// </summary>
		/// <param name="info">SerializationInfo.</param>
		/// <param name="context">StreamingContext.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			info.AddValue("poly", poly);
			info.AddValue("lineProps", lineProps);
			info.AddValue("fillProps", fillProps);
			info.AddValue("texTransform", texTransform);
		}
		#endregion //ISerializable Members

		#region public members
		/// <summary>
		/// Gets or sets the Polygon edit path.
		/// </summary>
		public Poly3 Poly
		{
			get{return poly;}
			set{poly = value;}
		}

		/// <summary>
		/// Gets the LineProperties of the Terrain layer.
		/// </summary>
		public LineProperties LineProps
		{
			get{return lineProps;}
		}
		
		/// <summary>
		/// Gets the FillProperties of the Terrain layer.
		/// </summary>	
		public FillProperties FillProps
		{
			get{return fillProps;}
		}
		
		/// <summary>
		/// Indicates active Terrain edit in the dialog box or on the plan.
		/// </summary>
		public bool EditInDialog
		{
			get{return editInDialog;}
			set{editInDialog = value;}
		}

		#endregion //public members


		public override void CreateDefaultMaterials()
		{
			if(materials.Count > 0)
			{
				// Visualization materials are disposed before clearing so they are not orphaned.
				materials.DisposeVisuMaterials();
				materials.Clear();
			}
						
			AECMaterial defaultMat = AECManager.MaterialDatabase.CreateMaterial( AECManager.MaterialDatabase.GetDefaultMaterialName( "STR_AEC_MATERIALS_FOR_BEDS" ), false, true );
			if( defaultMat != null )
			{
				materials.Add( defaultMat );
			}
		}
	}
}
