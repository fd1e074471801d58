/*
 * Holds the editable data of a floor: a closed contour polygon, a level, a thickness, contour line
 * properties, a texture transform, a flag for material fill properties, and the materials list it
 * uses from the base. CopyValuesTo copies into the destination's own polygon, line property and
 * transform objects rather than replacing them, so these readonly fields keep their identity.
 * Defaults are read from and written to a configuration category and the shared user material
 * store. Serialization writes DataVersion 1 and reads the fill flag only for version 1 data. A 3D
 * preview shows a BaseFloor built from the dialog data. Thickness defers to the parent floor's
 * layout when one exists, so the stored field and the value read back can differ.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyAEC.Materials;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.Preview;
using Brivelin.CyAEC.Elements.Layer;
using WindingRule = Brivelin.CyMath.Util.WindingRule;

namespace Brivelin.CyAEC.Elements.Floor
{
    /// <summary>
    /// Properties for BaseFloor
    /// </summary>
    [Serializable]
    public class BaseFloorProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {
        /// <summary>
        /// Never replaced after construction; copies write into it, so references handed out by
        /// Polygon keep pointing at the live contour.
        /// </summary>
        private readonly Poly2 polygon;
        private double level;
        /// <summary>
        /// Read back only when the parent is not a BaseFloor with a layout; the setter updates it
        /// in every case.
        /// </summary>
        private double thickness;
        private readonly LineProperties lineProps;
        private readonly Transform3D textureTransform;
        private bool useMaterialFillProps;
        private BrivelinPreview preview3D;
        private BaseFloor previewObject;
        /// <summary>
        /// Every constructor adds textureTransform to this list exactly once, so
        /// TextureTransformList[0] and TextureTransform are the same object.
        /// </summary>
        private readonly Transform3DList texTransformList = new Transform3DList(1);

        /// <summary>
        /// Constructor.
        /// </summary>
        public BaseFloorProperties()
            : this(null, false)
        {
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="contour">Sets the contour to the given one.</param>
        /// <param name="createDefaultMaterials"> </param>
        public BaseFloorProperties(Poly2 contour, bool createDefaultMaterials)
            : base(typeof(BaseFloor), 0)
        {
            // Marks the data as version 1, the layout that includes the material fill flag.
            DataVersion = 1;
            if (contour == null)
            {
                // Half the side length, so the default contour is a 4 by 4 square centred on the
                // origin, from (-2,-2) to (2,2).
                double half = 2.0;
                polygon = new Poly2();
                polygon.Closed = true;
                polygon.Points.Add(new Vector2(-half, -half));
                polygon.Points.Add(new Vector2(half, -half));
                polygon.Points.Add(new Vector2(half, half));
                polygon.Points.Add(new Vector2(-half, half));
                // In a y-up frame the corners above run counterclockwise, matching this winding.
                polygon.Winding = WindingRule.CounterClockwise;
            }
            else
            {
                // A new polygon built from the contour is used, and its winding is set to
                // counterclockwise whatever the source had.
                polygon = new Poly2(contour);
                polygon.Winding = WindingRule.CounterClockwise;
            }
            level = 0.0;
            // Level 0 and thickness 0.1 are the built-in starting values; ReadDefaults can
            // overwrite them later.
            thickness = 0.1;
            lineProps = new LineProperties(LineProperties.Default);
            textureTransform = new Transform3D();
            texTransformList.Add(textureTransform);
            useMaterialFillProps = false;

            // Materials are created only on request; the parameterless constructor passes false.
            if (createDefaultMaterials)
            {
                CreateDefaultMaterials();
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="source">The specification source of the new BaseFloorProperties.</param>
        public BaseFloorProperties(BaseFloorProperties source) : base(source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException(Localization.ModuleResources.Level2ExceptionMessage, "source");
            }
            // Empty objects are created first because CopyValuesFromHere copies into the
            // destination's existing polygon, line properties and transform instead of assigning
            // new ones.
            polygon = new Poly2();
            lineProps = new LineProperties();
            textureTransform = new Transform3D();
            texTransformList.Add(textureTransform);
            // Fills the objects created above with the base values and the floor values of source.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Deserialization constructor.
        /// </summary>
        /// <param name="info">SerializationInfo</param>
        /// <param name="context">StreamingContext</param>
        protected BaseFloorProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Keys must match those written in GetObjectData. The polygon uses a literal key; the
            // other fields use ResourceHelper names.
            polygon = (Poly2)info.GetValue("polygon", typeof(Poly2));
            level = (double)info.GetValue(ResourceHelper.strLevel, typeof(double));
            thickness = (double)info.GetValue(ResourceHelper.strThickness, typeof(double));
            lineProps = (LineProperties)info.GetValue(ResourceHelper.strContourLineProps, typeof(LineProperties));
            textureTransform = (Transform3D)info.GetValue(ResourceHelper.strTextureTransform, typeof(Transform3D));
            // The deserialized transform is put into the list so TextureTransformList[0] stays the
            // same object as TextureTransform.
            texTransformList.Add(textureTransform);

            // Data with DataVersion below 1 has no fill flag entry, which GetBoolean would fail
            // on, so the flag falls back to false.
            if (DataVersion >= 1)
                useMaterialFillProps = info.GetBoolean(ResourceHelper.strUseMaterialFillProps);
            else
                useMaterialFillProps = false;
        }

        /// <summary>
        /// The floor contour
        /// </summary>
        public Poly2 Polygon
        {
            // Returns the live polygon, so callers edit this object's contour directly.
            get { return polygon; }
        }

        /// <summary>
        /// The distance of the plane to the z = 0 - plane (in meters)
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strLevel", AssignablePropertyType.Value)]
        public double Level
        {
            get { return level; }
            set { level = value; }
        }

        /// <summary>
        /// Floor Thickness
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strThickness", AssignablePropertyType.Value)]
        public double Thickness
        {
            get
            {
                // When the parent floor has a layout, its thickness takes precedence over the
                // stored field. For example, a stored 0.1 with a layout of 0.25 reads as 0.25.
                BaseFloor floor = Parent as BaseFloor;
                if (floor != null && floor.Layout != null)
                    return floor.Layout.Thickness;
                return thickness;
            }
            set
            {
                BaseFloor floor = Parent as BaseFloor;

                // The layout is adjusted to the new value, and the field is updated as well, so it
                // holds the value even if there is no layout.
                if (floor != null && floor.Layout != null)
                    floor.Layout.AdjustLayout(value);
                thickness = value;
            }
        }

        /// <summary>
        /// Contour line properties
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strContourLineProps",
            AssignablePropertyType.NestedObject)]
        public LineProperties LineProps
        {
            get { return lineProps; }
        }

        /// <summary>
        /// Additional texture transformation
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strTextureTransform",
            AssignablePropertyType.Reference)]
        public Transform3D TextureTransform
        {
            get { return textureTransform; }
        }

        /// <summary>
        /// True if line properties of floor should be used. False if additional line parameters should be entered.
        /// </summary>
        [AssignableProperty(typeof (ResourceHelper), "strUseMaterialFillProps", AssignablePropertyType.Value)]
        public bool UseMaterialFillProps
        {
            get { return useMaterialFillProps;}
            set { useMaterialFillProps = value; }
        }

        /// <summary>
        /// Material of floor
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strMaterial", AssignablePropertyType.Reference)]
        public IAECMaterial Material
        {
            get
            {
                // Only the first material counts; an empty list yields AECMaterial.Default instead
                // of null.
                if (Materials.Count > 0)
                    return (Materials[0]);

                return AECMaterial.Default;
            }
        }

        /// <summary>
        /// sets the values of this to another instance
        /// </summary>
        /// <param name="destination">the instance to set this value</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            // Copying onto itself changes nothing, so it returns before the type check.
            if (destination == this)
            {
                return;
            }
            // A destination of a different type yields null and is rejected by the null check.
            BaseFloorProperties fl = destination as BaseFloorProperties;
            if (fl == null)
            {
                throw new BaseArgumentException(Localization.ModuleResources.Level2ExceptionMessage, "destination");
            }
            // Base values are copied first, then the floor fields into fl.
            base.CopyValuesTo(destination);
            CopyValuesFromHere(fl);
        }

        /// <summary>
        /// Copies through each member's own CopyValuesTo, so dest keeps its object identities,
        /// including the transform held in its texTransformList.
        /// </summary>
        private void CopyValuesFromHere(BaseFloorProperties dest)
        {
            polygon.CopyValuesTo(dest.polygon);
            dest.level = level;
            dest.thickness = thickness;
            lineProps.CopyValuesTo(dest.lineProps);
            textureTransform.CopyValuesTo(dest.textureTransform);
            dest.useMaterialFillProps = useMaterialFillProps;
        }

        /// <summary>
        /// adds dialog pages
        /// </summary>
        /// <param name="args">CyDialogPageArgs</param>
        /// <returns> </returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs args2;

            args2 = new AddDialogPagesEventArgs(args);
            // Adding is raised before Added on the same args; this class adds no pages itself.
            FireAddingDialogPages(args2);
            FireAddedDialogPages(args2);

            return true;
        }


        /// <summary>
        /// Read default values
        /// </summary>
        /// <param name="eventArgs"></param>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category != null)
            {
                // Each option is applied only when it is present and non-null; a missing one keeps
                // the current value. Lookups here use the single-key indexer, while WriteDefaults
                // passes true as a second argument.
                CyConfigOption option = category.Options[ResourceHelper.strLevel];

                if (option != null)
                {
                    if (option.Value != null)
                        level = (double)(option.Value);
                }

                option = category.Options[ResourceHelper.strThickness];
                if (option != null)
                {
                    if (option.Value != null)
                        thickness = (double)(option.Value);
                }

                // The line properties read their own defaults from the same event args.
                lineProps.ReadDefaults(eventArgs);

                option = category.Options[ResourceHelper.strTextureTransform];
                // Unlike the other options, a missing or null texture option resets the transform
                // to identity instead of keeping its current matrix.
                if (option != null && option.Value != null)
                {
                    Matrix4 matrix = ((Matrix4)(option.Value));
                    textureTransform.Matrix = matrix;
                }
                else
                {
                    textureTransform.Matrix = Matrix4.identityMatrix;
                }
             
                option = category.Options[ResourceHelper.strUseMaterialFillProps];
                if (option != null)
                {
                    if (option.Value != null)
                        useMaterialFillProps = (bool) (option.Value);
                }

            }

            // A user-saved material replaces any already present, and the built-in default
            // is created only if the list is still empty.
            AECMaterial aecDefaultMat =
                AECManager.UserMaterials[UniqueTypeDescription, 0, 0];

            // The lookup above uses this type's UniqueTypeDescription with indexes 0 and 0, the
            // same key WriteDefaults stores the current material under.
            if (aecDefaultMat != null)
            {
                DisposeAndClearMaterials();
                materials.Add(aecDefaultMat);
            }

            // The material steps run even when category is null, so a call without a category can
            // still fill the list.
            if (materials.Count == 0)
            {
                CreateDefaultMaterials();
            }

            // The result reports only whether a category existed; the material steps above ran
            // either way.
            return category != null;
        }

        /// <summary>
        /// Writes the default values
        /// </summary>
        /// <param name="eventArgs"></param>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            // Without a category nothing is written, not even the user material.
            if (category == null)
            {
                return false;
            }

            // Each value is written only if the lookup with true as second argument returns an
            // option.
            CyConfigOption option = category.Options[ResourceHelper.strLevel, true];
            if (option != null)
                option.Value = level;
            option = category.Options[ResourceHelper.strThickness, true];
            if (option != null)
                option.Value = thickness;
            bool ret = lineProps.WriteDefaults(eventArgs);

            option = category.Options[ResourceHelper.strTextureTransform, true];
            if (option != null)
                option.Value = textureTransform.Matrix;

            option = category.Options[ResourceHelper.strUseMaterialFillProps, true];
            if (option != null)
                option.Value = useMaterialFillProps;

            // Material is the first list entry or AECMaterial.Default. It is stored under the key
            // that ReadDefaults looks up.
            AECManager.UserMaterials.Add(
                new AECMaterialContainerElement(UniqueTypeDescription, 0, 0,
                    Material as AECMaterial));

            // The material store is written out before the configuration is persisted.
            AECManager.UserMaterials.Write();

            // The result reflects only whether the configuration changes were persisted.
            return category.Configuration.PersistChanges();
        }

        #region preview

        /// <summary>
        /// Materialset preview
        /// </summary>
        public BrivelinPreview Preview3D
        {
            set { preview3D = value; }
            get { return preview3D; }
        }

        /// <summary>
        /// Materialset preview object
        /// </summary>
        public object PreviewObject
        {
            get { return previewObject; }
        }

        /// <summary>
        /// Creates preview object
        /// </summary>
        public void CreatePreviewObject()
        {
            // Does nothing without a preview control. The preview floor is built once from
            // DialogDataObjects and reused on later calls.
            if (preview3D != null)
            {
                if (previewObject == null)
                    previewObject = new BaseFloor(DialogDataObjects);

                // The scene is cleared first, so only the floor's visualization is shown.
                preview3D.Scene.ClearScene();

                preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
                preview3D.ShowAll();
            }
        }

        /// <summary>
        /// Update preview
        /// </summary>
        /// <param name="eventArgs"></param>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            if (preview3D != null)
            {
                // A floor created here starts from the dialog data. An existing one instead gets
                // the change applied through ApplyDataToObject with the event args.
                if (previewObject == null)
                {
                    previewObject = new BaseFloor(DialogDataObjects);
                }
                else
                {
                    previewObject.ApplyDataToObject(this, eventArgs);
                }

                preview3D.Scene.ClearScene();
                // Uses GetVisualizationObject, where CreatePreviewObject calls
                // CreateVisualizationObject. The view is then refreshed rather than shown with
                // ShowAll.
                preview3D.Scene.AddObject(previewObject.GetVisualizationObject());

                preview3D.Refresh();
            }
        }
        #endregion


        /// <summary>
        /// Clone object
        /// </summary>
        public override object Clone()
        {
            return new BaseFloorProperties(this);
        }

        [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Set before the base data is written, so the output always carries version 1 and the
            // fill flag entry that the deserialization constructor checks for.
            DataVersion = 1;
            base.GetObjectData(info, context);
            info.AddValue("polygon", polygon);
            info.AddValue(ResourceHelper.strLevel, level);
            info.AddValue(ResourceHelper.strThickness, thickness);
            info.AddValue(ResourceHelper.strContourLineProps, lineProps);
            info.AddValue(ResourceHelper.strTextureTransform, textureTransform);
            info.AddValue(ResourceHelper.strUseMaterialFillProps, useMaterialFillProps); 
        }

        /// <summary>
        /// Creates default materialset
        /// </summary>
        public override void CreateDefaultMaterials()
        {
            // An existing list has its visualization materials disposed and is cleared before the
            // default is added.
            if (materials.Count > 0)
            {
                materials.DisposeVisuMaterials();
                materials.Clear();
            }

            // The default comes from the database's default name for FLOORS. If creation returns
            // null, the list stays empty.
            AECMaterial aecMat = AECManager.MaterialDatabase.CreateMaterial(
                AECManager.MaterialDatabase.GetDefaultMaterialName("FLOORS"),
                false,
                true);

            if (aecMat != null)
            {
                materials.Add(aecMat);
            }
        }

        #region Required to use this class as Base Type

        /// <summary>
        /// Gets the texture transform list.
        /// </summary>
        /// <value>The Transform3DList</value>
        public override Transform3DList TextureTransformList
        {
            // Returns the same list object each time; its only entry is textureTransform.
            get { return texTransformList; }
        }

        #endregion


        /// <summary>
        /// This method is called when the thickness is changed through the LayoutProperties.
        /// </summary>
        /// <param name="e">The thickness through the event args</param>
        public void OnThicknessChanged(ThicknessChangedEventArgs e)
        {
            // update own thickness property
            Thickness = e.Thickness;

            // update the opened dialog 
            FireUpdateDialog(null);
        }

    }
}
