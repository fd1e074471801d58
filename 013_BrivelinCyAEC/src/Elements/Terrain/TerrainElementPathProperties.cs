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
	/// Summary description for TerrainElementPathProperties.
	/// </summary>
	[Serializable]
	public class TerrainElementPathProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		#region Members

		//property member variable for the terrain level path editor.
		private Poly3 poly;

        /// <summary>
        /// Full width of the swept band, in the same units as the path points; default 12500.
        /// </summary>
        private double width;

		//3d preview member
		private BrivelinPreview preview3D;

		//3d preview object
		private TerrainElementPath previewObject;

		//LineProperties of the Terrain profile/outline.
		private LineProperties lineProps;

		//FillProperties of the Terrain profile.
		private FillProperties fillProps;

		// EditInDialog property.
		private bool editInDialog;

		private Transform3D texTransform;

		private Transform3DList texTransformList = new Transform3DList(1);

		#endregion

		#region Constructors

		#region Default Constructors

		/// <summary>
        /// Explicit Default Constructor.
		/// </summary>
		public TerrainElementPathProperties()
            : this(false, 12500.0, false)
		{
            width = 12500.0d;
		}

		/// <summary>
        /// Explicit Default Constructor.
		/// </summary>
		/// <param name="createDefaultMaterials">Create the Default materials.</param>
        /// <param name="width">The width of the path</param>
        /// <param name="createMaterials">Default materials.</param>
        public TerrainElementPathProperties(bool createDefaultMaterials, double width, bool createMaterials)
            : base(typeof(TerrainElementPath), 0)
        {
            this.width = width;

            poly = new Poly3();
            preview3D = null;
            previewObject = null;
            lineProps = new LineProperties(LineProperties.Default);
            fillProps = new FillProperties(FillProperties.Empty);
            editInDialog = false;
            texTransform = new Transform3D();
            // The list must hold the same instance as texTransform so the two stay in step.
            int index = texTransformList.Add(texTransform);
            if (createDefaultMaterials)
            {
                CreateDefaultMaterials();
            }

        }

        
        #endregion //Default Constructors
		
		
		/// <summary>
		/// Copy Constructor for TerrainElementPathProperties.
		/// </summary>
		/// <param name="source"></param>
		public TerrainElementPathProperties(TerrainElementPathProperties source) : base(source)
		{
			if (source == null)
                throw new BaseArgumentNullException(ResourceHelper.GetString("STR_SYSTEM_MAIN_INVALID_OBJECT_COPY"), "source");
			// The path line is deep-copied so dialog edits never move the source path.
			poly = source.poly.Clone() as Poly3;
            width = source.width;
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
		protected TerrainElementPathProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			poly = (Poly3) info.GetValue("poly", typeof(Poly3));
            // Width must be present in the stream; a stream without it throws here.
            width = (double) info.GetValue("width", typeof(double));
			lineProps = (LineProperties) info.GetValue("lineProps", typeof(LineProperties));
			fillProps = (FillProperties) info.GetValue("fillProps", typeof(FillProperties));
			texTransform = (Transform3D)info.GetValue("texTransform", typeof(Transform3D));
			// editInDialog is not serialized and reads back as false.
			texTransformList.Add(texTransform);
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// CopyValuesTo for TerrainElementPathProperties.
		/// </summary>
		/// <param name="destination">CyDialogData to copy values to.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
			if (destination == null)
                throw new BaseArgumentNullException(ResourceHelper.GetString("INVALID_POINTER"));
			// Copying onto itself returns early.
			if (destination == this)
				return;
            TerrainElementPathProperties destProp = destination as TerrainElementPathProperties;
			if ( destProp == null )
                throw new BaseArgumentException(ResourceHelper.GetString("STR_SYSTEM_MAIN_INVALID_OBJECT_COPY"), "source");
			
			base.CopyValuesTo(destination);
			
			// The polygon is replaced by a clone, while line, fill and texture are copied into
			// existing objects so that shared references stay valid.
			destProp.poly = poly.Clone() as Poly3;
            destProp.width = width;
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
				// An option whose value is null leaves the current transform as it is; only a
				// missing option resets it to identity, unlike the bed, which resets in both
				// cases.
				if (opt != null)
				{
					if (opt.Value != null)
					{
						Matrix4 matrix = (Matrix4)opt.Value;
						texTransform.Matrix = matrix;
					}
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
					defaultMat = AECManager.MaterialDatabase.CreateMaterial( AECManager.MaterialDatabase.GetDefaultMaterialName( "STR_AEC_MATERIAL_FOR_TERRAINPATH" ), false , true);
				if( defaultMat != null )
				{
					// It replaces the present material rather than landing behind it.
					DisposeAndClearMaterials();
					materials.Add(defaultMat);
				}
			}
			else
				retVal = false;

			// Ensures materials[0] exists for WriteDefaults and Material.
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
				// With no materials the shared default is returned instead of null.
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
					// The preview shares this properties object, so width changes show up in it
					// directly.
					previewObject = new TerrainElementPath(this);
				}

				preview3D.Scene.ClearScene();
                // Each call makes a new node, so the scene is cleared before adding it.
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
					previewObject = new TerrainElementPath(this);
				}
				else
				{
                    bool retVal = previewObject.ApplyDataToObject(this, eventArgs);
				}
				// The scene is only rebuilt on CreateObject; other reasons rely on the update
				// applied to the existing preview object.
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
			TerrainElementPathProperties clone = new TerrainElementPathProperties(this);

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
			info.AddValue("width", width);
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
        /// Gets or sets the width of the path.
        /// </summary>
        public double Width
        {
            get { return width; }
            // No range check: zero or negative widths are passed straight to the sweep.
            set { width = value; }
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
				// Visualization materials are released before the list is cleared.
				materials.DisposeVisuMaterials();
				materials.Clear();
			}

            AECMaterial defaultMat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("STR_AEC_MATERIAL_FOR_TERRAINPATH"), false, true);
            if (defaultMat != null)
            {
                materials.Add(defaultMat);
            }
		}
	}
}
