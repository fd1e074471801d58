using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

using Brivelin.CyCore;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Materials;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyAEC.Elements.Support
{
    /// <summary>
    /// Grundeigenschaften der Stuetzen
    /// </summary>
    [Serializable]
    public class BaseSupportProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {
        private SupportType supportType;
		private readonly LineProperties lineProps;
        private bool autoHeight;
        private double width;
        private double depth;
        private double height;

		private readonly Transform3D texTransform;

       #region Constructors

        /// <summary>
        /// Default Constructor
        /// </summary>
        public BaseSupportProperties() : this(SupportType.Rectangular)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="type">Typ der Stütze (siehe SupportType)</param>
        public BaseSupportProperties(SupportType type) : this(type, false)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="type">Typ der Stütze (siehe SupportType)</param>
        /// <param name="createDefaultMaterials">Aggregierten Default-Materialien anlegen</param>
        public BaseSupportProperties(SupportType type, bool createDefaultMaterials) : base(typeof(BaseSupport), (int)type)
        {
            // The support type is also the subtype passed to the base and the key of the user
            // material. 0.3, 0.3 and 2.8 match the fallbacks in ReadDefaults; change both
            // together.
            supportType=type;
            autoHeight=true;
            width=0.3;
            depth=0.3;
            height=2.8;

            lineProps=new LineProperties();

            // Every constructor adds its own texTransform to texTransformList. The list's field
            // initializer runs before any constructor body, so it already exists here.
            // texTransform is readonly, so the list entry stays the same object for the lifetime
            // of this instance.
            texTransform=new Transform3D();
			int index=texTransformList.Add(texTransform);

            // Without this flag materials stay empty until CreateDefaultMaterials or ReadDefaults
            // fills them; Material then returns AECMaterial.Default.
            if(createDefaultMaterials)
            {
                CreateDefaultMaterials();
            }
        }

        /// <summary>
        /// Copy Constructor
        /// </summary>
        /// <param name="source">Object from which to be copied.</param>
        /// <exception cref="Brivelin.CyUtil.BaseArgumentNullException">Thrown if source was null</exception>
        public BaseSupportProperties(BaseSupportProperties source) : base(source)
        {
            if(source==null)
            { 
                throw new BaseArgumentNullException("source", ResourceHelper.GetResourceString("strBaseSupportProperties"));
            }

            supportType=source.SupportType;
            autoHeight=source.autoHeight;
            width=source.width;
            depth=source.depth;
            height=source.height;

            // New instances, so the copy never shares the line or texture objects of the source.
            lineProps=new LineProperties(source.lineProps);

            texTransform=new Transform3D(source.texTransform);
			texTransformList.Add(texTransform);
                                 }

        /// <summary>
        /// Deserialization Constructor
        /// </summary>
        protected BaseSupportProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // The "m_" key names are shared by GetObjectData, this constructor and the stored
            // defaults; renaming one breaks reading older files or settings.
            supportType=(SupportType)info.GetValue("m_SupportType", typeof(SupportType));
            autoHeight=(bool)info.GetValue("m_AutoHeight", typeof(bool));
            width=(double)info.GetValue("m_Width", typeof(double));
            depth=(double)info.GetValue("m_Depth", typeof(double));
            height=(double)info.GetValue("m_Height", typeof(double));

            lineProps=(LineProperties)info.GetValue("m_LineProps", typeof(LineProperties));

            // The deserialized transform takes the place of the one a normal constructor creates
            // and is registered in the list the same way.
            texTransform=(Transform3D)info.GetValue("m_TextureTransform", typeof(Transform3D));
			int index=texTransformList.Add(texTransform);
        }

        #endregion

        #region ICyDialogData
        #region ICloneable Members
        /// <summary>
        /// Returns a copy of this object
        /// </summary>
        /// <returns>A copy of this object</returns>
        public override object Clone()
        {
            return new BaseSupportProperties(this);
        }
        #endregion

        /// <summary>
        /// Copies the property values of this instance to the destination property object.
        /// </summary>
        /// <param name="destination">The destination object.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if(destination==null)
            {
                throw new BaseArgumentNullException("destination");
            }
            // Copying onto itself is skipped.
            if(destination==this)
            {
                return;
            }

            BaseSupportProperties dest=(BaseSupportProperties)destination;

            if(dest==null)
            {
                throw new BaseArgumentException("Destination is not of same type as source", "destination");
            }

            // Base properties
            base.CopyValuesTo(destination);

            // active properties
            dest.SupportType=supportType;
            // lineProps and texTransform are readonly, so their values are copied into the
            // destination's existing objects and its texTransformList entry stays valid.
            dest.autoHeight=autoHeight;
            dest.width=width;
            dest.depth=depth;
            dest.height=height;
            lineProps.CopyValuesTo(dest.lineProps);
			texTransform.CopyValuesTo(dest.texTransform);
		}
        #endregion

        #region ICyDialogPageProvider
        /// <summary>
        /// Create and add dialog pages
        /// </summary>
        /// <param name="args">Container for properties</param>
        /// <returns>Must return success</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Both events get the same args object, adding first, then added; this method always
            // reports success.
            AddDialogPagesEventArgs e=new AddDialogPagesEventArgs(args);
            FireAddingDialogPages(e);
            FireAddedDialogPages(e);
            return true;
        }
        #endregion

        #region ICyDialogDefaultsProvider Members
        /// <summary>
        /// Reads all defaults for this type from the application settings/configuration.
        /// </summary>
        /// <param name="eventArgs">Args to read the defaults from</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool ret=true;

            // A missing option resets its value to the built-in default instead of keeping the
            // current one.
            CyConfigCategory configCategory=eventArgs.ConfigCategory;
            if(configCategory!=null)
            {
                // auto height
                CyConfigOption co=configCategory.Options["m_AutoHeight"];
                if(co!=null&&co.Value!=null)
                {
                    autoHeight=(bool)co.Value;
                }
                else
                {
                    autoHeight=true;
                }

                // width
                co=configCategory.Options["m_Width"];
                if(co!=null&&co.Value!=null)
                {
                    width=(double)co.Value;
                }
                else
                {
                    width=0.3;
                }

                // depth
                co=configCategory.Options["m_Depth"];
                if(co!=null&&co.Value!=null)
                {
                    depth=(double)co.Value;
                }
                else
                {
                    depth=0.3;
                }

                // height
                co=configCategory.Options["m_Height"];
                if(co!=null&&co.Value!=null)
                {
                    height=(double)co.Value;
                }
                else
                {
                    height=2.8;
                }

                // Texturen
                co=configCategory.Options["m_TextureTransform"];
                if(co!=null&&co.Value!=null)
                {
                    Matrix4 m=(Matrix4)co.Value;
                    texTransform.Matrix=m;
                }
                else
                {
                    texTransform.Matrix=Matrix4.identityMatrix;
                }

				lineProps.ReadDefaults(eventArgs);

				// User material stored for this type and support type, else a new default
				// material. It replaces any material already in the list, so Material
				// returns it.
				AECMaterial currentMaterial=(AECMaterial)AECManager.UserMaterials[UniqueTypeDescription, (int)supportType, 0];
				if(currentMaterial==null)
				{
					currentMaterial=AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("DefaultMaterial"), false, true);
				}
				if(currentMaterial!=null)
				{
					DisposeAndClearMaterials();
					int index=materials.Add(currentMaterial);
				}
            }
            else
            {
                ret=false;
            }

            // Runs even without a config category, so materials hold an entry whenever the
            // database can create one.
            if(materials.Count==0)
			{
				CreateDefaultMaterials();
			}
            return ret;
        }

        /// <summary>
        /// Writes all defaults of this type to the application settings/configuration.
        /// </summary>
        /// <param name="eventArgs">Args to write the defaults to</param>
        /// <returns><c>true</c> on success, <c>false</c> on failure.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory configCategory=eventArgs.ConfigCategory;
            if(configCategory==null)
            {
                return false;
            }

            // Allgemeine Eigenschaften
            CyConfigOption option=configCategory.Options["m_AutoHeight", true];
            if(option!=null)
            {
                option.Value=autoHeight;
            }

            option=configCategory.Options["m_Width", true];
            if(option!=null)
            {
                option.Value=width;
            }

            option=configCategory.Options["m_Depth", true];
            if(option!=null)
            {
                option.Value=depth;
            }

            option=configCategory.Options["m_Height", true];
            if(option!=null)
            {
                option.Value=height;
            }

            // Texturen
            option=configCategory.Options["m_TextureTransform", true];
            if(option!=null)
            {
                option.Value=texTransform.Matrix;
            }

			lineProps.WriteDefaults(eventArgs);

            // Users materials
            if(materials.Count>0)
            {
                AECManager.UserMaterials.Add(new AECMaterialContainerElement(UniqueTypeDescription, (int)supportType, 0, materials[0] as AECMaterial));
            }
            // Only the first material is stored as the user default, keyed by type and support
            // type. User materials are written separately; the return value is the result of
            // persisting the config.
            AECManager.UserMaterials.Write();

            return configCategory.Configuration.PersistChanges();
        }
        #endregion

        #region ICyDialogPreviewProvider related members
        private Brivelin.Preview.BrivelinPreview preview3D;
		/// <summary>
		/// Gets or sets the preview window
		/// </summary>
		public Brivelin.Preview.BrivelinPreview Preview3D
		{
			get
			{
				return preview3D;
			}
			set
			{
				preview3D=value;
			}
		}

        private BaseSupport previewObject;
        /// <summary>
        /// Gets the object to be used for preview
        /// 
        /// Requirements:
        ///  * Contains no new or delete
        ///  * Contains no System.Collections inheriting type
        ///  * No memory allocations during setup of the VO
        /// </summary>
        public object PreviewObject
        {
            get
            {
                return previewObject;
            }
        }

        /// <summary>
        /// Erzeugt das previewObject-Objekt.
        /// </summary>
        public void CreatePreviewObject()
        {
			if(preview3D!=null)
            {
                // Built once from this object and reused; clearing the scene first keeps a single
                // object in the preview. Nothing happens while no preview is set.
                if(previewObject==null)
                {
					previewObject=new BaseSupport(this);
                }
				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
                preview3D.ShowAll();
            }
        }

		/// <summary>
		/// Applies data and writes data
		/// </summary>
		/// <param name="eventArgs"></param>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
			if(preview3D!=null)
            {
                // A fresh object already carries the current data; later calls apply the changed
                // values to the existing one.
                if(previewObject==null)
                {
					previewObject=new BaseSupport(this);
                }
                else
                {
                    bool result=previewObject.ApplyDataToObject(this, eventArgs);
                }

				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
                preview3D.Refresh();
            }
        }
        #endregion

        #region ISerializable Members

        /// <summary>
        /// Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"/> with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
        /// <exception cref="T:Brivelin.CyUtil.BaseArgumentNullException"><paramref name="info"/> is null.</exception>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // active properties
            info.AddValue("m_SupportType", supportType);
            info.AddValue("m_AutoHeight", autoHeight);
            info.AddValue("m_Width", width);
            info.AddValue("m_Depth", depth);
            info.AddValue("m_Height", height);

            info.AddValue("m_LineProps", lineProps);

            info.AddValue("m_TextureTransform", texTransform);
        }

        #endregion

        #region Properties
        /// <summary>
        /// Type of support
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strSupportType", AssignablePropertyType.Enum)]
        public SupportType SupportType
        {
            get
            {
                return supportType;
            }
            set
            {
                supportType=value;
            }
        }

		/// <summary>
		/// Determines whether the support decides whether to have a automatic height
		/// or one computed by the setup data.
		/// </summary>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strAutoHeight", AssignablePropertyType.Enum)]
		public bool AutoHeight
		{
			get
			{
				return autoHeight;
			}
			set
			{
				autoHeight=value;
			}
		}

        /// <summary>
        /// Gets or Sets where the rectangular support is wide.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strWidth", AssignablePropertyType.Enum)]
        public double Width
        {
            get
            {
                return width;
            }
            set
            {
                width=value;
            }
        }

        /// <summary>
        /// Gets or Sets where the rectangular support is deep.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strDepth", AssignablePropertyType.Enum)]
        public double Depth
        {
            get
            {
                return depth;
            }
            set
            {
                depth=value;
            }
        }

        /// <summary>
        /// Gets or Sets where the rectangular support is high.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strHeight", AssignablePropertyType.Enum)]
        public double Height
        {
            get
            {
                return height;
            }
            set
            {
                height=value;
            }
        }

        /// <summary>
        /// Gets the contour line properties
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strContourLineProps", AssignablePropertyType.Category)]
        public LineProperties LineProps
        {
            get
            {
                return lineProps;
            }
        }

		/// <summary>
		/// Gets the texture transform
		/// </summary>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strTextureTransform", AssignablePropertyType.Transform3D)]
		public Transform3D TextureTransform
		{
			get
			{
				return texTransform;
			}
		}

		/// <summary>
		/// Gets the material
		/// </summary>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strMaterial", AssignablePropertyType.Transform3D)]
		public IAECMaterial Material
		{
			get
			{
				// Falls back to AECMaterial.Default while no material exists.
				if(Materials.Count>0)
				{
					return Materials[0];
				}
				return AECMaterial.Default;
			}
		}
        #endregion

		#region AECProperties implemented members
		/// <summary>
		/// Erzeugt die aggregierten Default-Materialien
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			// Visualization materials are disposed before the list is cleared. The list then holds
			// a single default material, or stays empty if the database returns null.
			if(materials.Count>0)
			{
				materials.DisposeVisuMaterials();
				materials.Clear();
			}
			AECMaterial material=AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("DefaultMaterial"), false, true);
			if(material!=null)
			{
				int index=materials.Add(material);
			}
		}

		private readonly Transform3DList texTransformList=new Transform3DList(1);
		/// <summary>
		/// Gets the texture transformations
		/// </summary>
		public override Transform3DList TextureTransformList
		{
			get
			{
				return texTransformList;
			}
		}
		#endregion
    }
}
