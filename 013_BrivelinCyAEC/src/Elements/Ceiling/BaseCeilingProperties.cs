/*
 * Holds the editable properties of a BaseCeiling: level, thickness, contour line style, one
 * texture transform, a material-fill flag, and the materials kept by the base class. It copies
 * itself through CopyValuesTo and serializes with a data version. It reads and writes its values
 * as configuration defaults, together with a user material stored under its type description, and
 * drives a 3D preview of a ceiling built from the current dialog data. Copying fills the line
 * properties and texture transform that the constructors already created, while deserialization
 * takes them from the stream. Material and FillProps read the material at index 0 and fall back to
 * defaults when the list is empty.
 */
using System;
using System.Resources;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Materials;



using Brivelin.CyAEC.Controls;

using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Ceiling
{
    [Serializable]
    public class BaseCeilingProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {
        #region member variables

        double level;
        double thickness;

        /// <summary>
        /// Readonly, so after construction it is only filled in place, by CopyValuesTo and by
        /// ReadDefaults.
        /// </summary>
        readonly LineProperties lineProps;
        /// <summary>
        /// Each constructor adds texTransform to this list once; TextureTransformList exposes it.
        /// </summary>
        readonly Transform3DList texTransformList = new Transform3DList(1);
        readonly Transform3D texTransform;
        bool useMaterialFillProps;

        #endregion

        #region constructor

        /// <summary>
        /// Starts with level 0, thickness 0.1, solid default lines, a fresh texture transform and
        /// the material flag off. The default material is added only when requested.
        /// </summary>
        public BaseCeilingProperties(bool createDefaultMaterials)
            : base(typeof(BaseCeiling), 0)
        {
            // Version 1 is the format that includes UseMaterialFillProps; the deserialization
            // constructor reads that value only from version 1 on.
            this.DataVersion = 1;

            this.level = 0.0;
            this.thickness = 0.1;

            this.lineProps = new LineProperties(LineProperties.Default);
            this.lineProps.PenStyle = PenStyle.Solid;

            this.texTransform = new Transform3D();
            int index = texTransformList.Add(texTransform);

            this.useMaterialFillProps = false;

            if (createDefaultMaterials)
            {
                this.CreateDefaultMaterials();
            }
        }

        /// <summary>
        /// The line properties and texture transform are created empty first, because the private
        /// CopyValuesTo fills the destination's existing objects instead of assigning new ones.
        /// </summary>
        public BaseCeilingProperties(BaseCeilingProperties source)
            : base(source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException(CyUtilStrings.strSource, "BaseCeilingProperties::BaseCeilingProperties");
            }

            this.lineProps = new LineProperties();

            this.texTransform = new Transform3D();
            texTransformList.Add(texTransform);

            source.CopyValuesTo(this);
        }

        #endregion

        #region deserialization

        /// <summary>
        /// Rebuilds the fields from the names written by GetObjectData. DataVersion is checked only
        /// after the base constructor has run.
        /// </summary>
        protected BaseCeilingProperties(
            SerializationInfo info,
            StreamingContext context)
            : base(info, context)
        {
            this.level = (double)info.GetValue("Level", typeof(System.Double));
            this.thickness = (double)info.GetValue("Thickness", typeof(System.Double));

            this.lineProps = (LineProperties)info.GetValue("LineProperties", typeof(LineProperties));

            this.texTransform = (Transform3D)info.GetValue("TextureTransform", typeof(Transform3D));
            int index = texTransformList.Add(texTransform);

            // Streams older than version 1 have no UseMaterialFillProps entry, so the flag is
            // false for them.
            if (DataVersion >= 1)
            {
                this.useMaterialFillProps = info.GetBoolean("UseMaterialFillProps");
            }
            else
            {
                this.useMaterialFillProps = false;
            }
        }

        #endregion

        #region public member functions

        /// <summary>
        /// Accepts only BaseCeilingProperties, and copying to itself does nothing. The base part is
        /// copied first. The call with the typed dest then binds to the private overload, which
        /// copies this class's own fields.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            var dest = destination as BaseCeilingProperties;
            if (dest == null)
            {
                throw new BaseArgumentException("CyDialogData::Wrong type", "destination");
            }

            base.CopyValuesTo(destination);

            this.CopyValuesTo(dest);
        }
        
        /// <summary>
        /// Checks null, self and type, then delegates to the source's CopyValuesTo, so both copy
        /// directions run the same code.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException(CyUtilStrings.strSource);
            }

            if (source == this)
            {
                return;
            }

            var src = source as BaseCeilingProperties;
            if (src == null)
            {
                throw new BaseArgumentException("CyDialogData::Wrong type", CyUtilStrings.strSource);
            }

            source.CopyValuesTo(this);
        }


        #region ICyDialogPageProvider

        /// <summary>
        /// Adds the dialog pages provided by this object.
        /// </summary>
        /// <param name="args">The arguments required to add the pages.</param>
        /// <returns>
        /// <c>true</c> if the operation was successful, <c>false</c> otherwise.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Adds no pages itself. It raises the adding and added events, in that order, with one
            // shared argument object, so listeners supply the pages; it always returns true.
            var eventArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(eventArgs);

            FireAddedDialogPages(eventArgs);

            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider

        /// <summary>
        /// A missing option or a null value keeps the current level, thickness or flag, but a
        /// missing texture transform resets it to the identity matrix. The material step runs even
        /// without a category, and the method returns true only when a category was present.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            var cat = eventArgs.ConfigCategory;

            if (cat != null)
            {
                var option = cat.Options["Level"];
                if (option != null)
                {
                    if (option.Value != null)
                    {
                        this.level = (double)option.Value;
                    }
                }

                option = cat.Options["Thickness"];
                if (option != null)
                {
                    if (option.Value != null)
                    {
                        this.thickness = (double)option.Value;
                    }
                }

                bool result = this.lineProps.ReadDefaults(eventArgs);

                option = cat.Options["TextureTransform"];
                if (option != null && option.Value != null)
                {
                    // The stored value must be a Matrix4; any other type makes this cast throw.
                    Matrix4 m = (Matrix4)option.Value;
                    this.texTransform.Matrix = m;
                }
                else
                {
                    this.texTransform.Matrix = Matrix4.identityMatrix;
                }

                option = cat.Options["UseMaterialFillProps"];
                if (option != null)
                {
                    if (option.Value != null)
                    {
                        this.useMaterialFillProps = (bool)option.Value;
                    }
                }
            }

            // The stored user material replaces the existing materials. If none is stored and the
            // list is empty, the default material is created, so Material and FillProps normally
            // find an entry at index 0.
            AECMaterial material = AECManager.UserMaterials[this.UniqueTypeDescription, 0, 0];
            if (material != null)
            {
                DisposeAndClearMaterials();
                materials.Add(material);
            }

            if (materials.Count == 0)
            {
                this.CreateDefaultMaterials();
            }

            return cat != null;
        }

        /// <summary>
        /// Returns false without writing anything when there is no category. Otherwise it stores
        /// each value under the option names ReadDefaults reads. It saves the current material as a
        /// user material under the type description with indexes 0, 0, the same key ReadDefaults
        /// looks up. It returns the result of persisting the configuration.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            var cat = eventArgs.ConfigCategory;
            if (cat == null)
            {
                return false;
            }

            CyConfigOption option = cat.Options["Level", true];
            if (option != null)
            {
                option.Value = this.level;
            }

            option = cat.Options["Thickness", true];
            if (option != null)
            {
                option.Value = this.thickness;
            }

            bool result = this.lineProps.WriteDefaults(eventArgs);

            option = cat.Options["TextureTransform", true];
            if (option != null)
            {
                option.Value = this.texTransform.Matrix;
            }

            option = cat.Options["UseMaterialFillProps", true];
            if (option != null)
            {
                option.Value = this.useMaterialFillProps;
            }

            // Material falls back to AECMaterial.Default when the list is empty, and the as cast
            // gives null if Material is not an AECMaterial.
            var container = new AECMaterialContainerElement(this.UniqueTypeDescription, 0, 0, Material as AECMaterial);
            AECManager.UserMaterials.Add(container);
            AECManager.UserMaterials.Write();

            return cat.Configuration.PersistChanges();
        }

        #endregion

        #region ICyDialogPreviewProvider

        /// <summary>
        /// The preview scene assigned from outside; both preview methods do nothing while it is
        /// null.
        /// </summary>
        BrivelinPreview preview3D;

        /// <summary>
        /// Built on the first preview call and reused after that.
        /// </summary>
        BaseCeiling previewObject;

        public BrivelinPreview Preview3D
        {
            get
            {
                return this.preview3D;
            }
            set
            {
                this.preview3D = value;
            }
        }

        public object PreviewObject
        {
            get
            {
                return this.previewObject;
            }
        }

        /// <summary>
        /// Builds the preview ceiling on first use. It uses a clone of the parent's contour when
        /// the parent is a BaseCeiling, otherwise a null contour. It then replaces the scene
        /// content with a newly created visualization and shows it whole.
        /// </summary>
        public void CreatePreviewObject()
        {
            if (this.preview3D != null)
            {
                if (this.previewObject == null)
                {
                    BaseCeiling ceiling = (this.Parent as BaseCeiling);
                    if (ceiling != null)
                    {
                        this.previewObject = new BaseCeiling((Poly2)ceiling.Contour.Clone(), this.DialogDataObjects);
                    }
                    else
                    {
                        this.previewObject = new BaseCeiling(null, this.DialogDataObjects);
                    }
                }

                preview3D.Scene.ClearScene();
                this.preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
                this.preview3D.ShowAll();
            }
        }

        /// <summary>
        /// An existing preview ceiling is updated in place from these properties and the change
        /// arguments; a ceiling created here is built from the dialog data and not updated again.
        /// Unlike CreatePreviewObject, it puts the current visualization into the cleared scene and
        /// refreshes instead of calling ShowAll.
        /// </summary>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            if (this.preview3D != null)
            {
                if (this.previewObject == null)
                {
                    BaseCeiling ceiling = (this.Parent as BaseCeiling);
                    if (ceiling != null)
                    {
                        this.previewObject = new BaseCeiling((Poly2)ceiling.Contour.Clone(), this.DialogDataObjects);
                    }
                    else
                    {
                        this.previewObject = new BaseCeiling(null, this.DialogDataObjects);
                    }
                }
                else
                {
                    bool result = this.previewObject.ApplyDataToObject(this, eventArgs);
                }

                preview3D.Scene.ClearScene();
                this.preview3D.Scene.AddObject(this.previewObject.GetVisualizationObject());
                this.preview3D.Refresh();
            }
        }

        #endregion

        #region public overrides

        /// <summary>
        /// Disposes the visual materials and empties the list before creating the default material,
        /// so this replaces rather than appends. If the database returns null, the list stays
        /// empty.
        /// </summary>
        public override void CreateDefaultMaterials()
        {
            if (materials.Count > 0)
            {
                materials.DisposeVisuMaterials();
                materials.Clear();
            }

            AECMaterial material = AECManager.MaterialDatabase.CreateMaterial(
                AECManager.MaterialDatabase.GetDefaultMaterialName("Titan-Wand"), false, true);

            if (material != null)
            {
                int index = materials.Add(material);
            }
        }

        public override Transform3DList TextureTransformList
        {
            get
            {
                return this.texTransformList;
            }
        }

        public override object Clone()
        {
            return new BaseCeilingProperties(this);
        }

        /// <summary>
        /// Sets the version to 1 before the base class writes its data, so the stored version
        /// matches the fields written below.
        /// </summary>
        public override void GetObjectData(
            SerializationInfo info, StreamingContext context)
        {
            this.DataVersion = 1;

            base.GetObjectData(info, context);

            info.AddValue("Level", this.level);
            info.AddValue("Thickness", this.thickness);
            info.AddValue("LineProperties", this.lineProps);

            info.AddValue("TextureTransform", this.texTransform);

            info.AddValue("UseMaterialFillProps", this.useMaterialFillProps);
        }

        #endregion

        /// <summary>
        /// Moves the level by the change in thickness, so level plus thickness stays the same. For
        /// example, level 0 with thickness 0.1 changed to 0.25 gives delta -0.15 and level -0.15,
        /// and -0.15 + 0.25 = 0.1 as before. The dialog is then told to refresh.
        /// </summary>
        public void OnThicknessChanged(ThicknessChangedEventArgs e)
        {
            double delta = this.thickness - e.Thickness;
            this.level += delta;
            this.Thickness = e.Thickness;

            this.FireUpdateDialog(null);
        }

        #region Attributes

        [AssignableProperty(typeof(ResourceHelper), "strLevel",
           AssignablePropertyType.String)]
        public double Level
        {
            get
            {
                return this.level;
            }
            set
            {
                this.level = value;
            }
        }

        [AssignableProperty(typeof(ResourceHelper), "strThickness",
           AssignablePropertyType.String)]
        public double Thickness
        {
            get
            {
                return this.thickness;
            }
            set
            {
                this.thickness = value;
            }
        }

        [AssignableProperty(typeof(ResourceHelper), "strContourLineProps",
           AssignablePropertyType.Object)]
        public LineProperties LineProps
        {
            get
            {
                return this.lineProps;
            }
        }

        /// <summary>
        /// The fill style of the first material, or FillProperties.Default when the list is empty.
        /// </summary>
        public FillProperties FillProps
        {
            get
            {
                if (materials.Count > 0)
                {
                    return materials[0].FillStyle;
                }

                return FillProperties.Default;
            }
        }

        [AssignableProperty(typeof(ResourceHelper), "strTextureTransform",
           AssignablePropertyType.Collection)]
        public Transform3D TextureTransform
        {
            get
            {
                return this.texTransform;
            }
        }

        [AssignableProperty(typeof(ResourceHelper), "strUseMaterialFillProps",
           AssignablePropertyType.String)]
        public bool UseMaterialFillProps
        {
            get
            {
                return this.useMaterialFillProps;
            }
            set
            {
                this.useMaterialFillProps = value;
            }
        }

        #endregion Attributes

        #region AECHelper

        [AssignableProperty(
            typeof(ResourceHelper), "strMaterial", AssignablePropertyType.Collection)]
        public IAECMaterial Material
        {
            get
            {
                if (this.Materials.Count > 0)
                {
                    return this.Materials[0];
                }

                return AECMaterial.Default;
            }
        }

        #endregion AECHelper

        /// <summary>
        /// The destination keeps its own line properties and texture transform objects, which
        /// receive this object's values; the plain fields are assigned directly.
        /// </summary>
        private void CopyValuesTo(BaseCeilingProperties dest)
        {
            dest.level = this.level;
            dest.thickness = this.thickness;

            this.lineProps.CopyValuesTo(dest.lineProps);

            this.texTransform.CopyValuesTo(dest.texTransform);

            dest.useMaterialFillProps = this.useMaterialFillProps;
        }

        #endregion // public member functions
    }
}
