/*
 * Holds every setting of a stair: its levels, step and going sizes, component thicknesses, two
 * handrail property sets, one material per eStairMaterial value and one texture transform per
 * material. ReadDefaults and WriteDefaults move these values between a configuration category and
 * the object, and they store the materials in AECManager.UserMaterials under this type, subtype
 * and material index. GetObjectData and the protected constructor serialize the object. CopyValues
 * serves both the copy constructor and CopyValuesTo. A BaseStair built from this object renders
 * the dialog preview. Before flights are built, CheckValues caches material ids from the material
 * list, and SetLocal passes those ids and the shared dimensions on to each flight's own
 * properties.
 */
using System;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.Preview;


namespace Brivelin.CyAEC.Elements.Stair
{
    #region BStairProperties
    // ****************************************************************************************************************
    // ****************************************************************************************************************
    // ****************************************************************************************************************
    /// <summary>
    /// Properties of a base stair object.
    /// </summary>
    [Serializable()]
    public class BaseStairProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {
        /// <summary>
        /// Material id cache, -1 until GetMaterialsIDs, AssignMaterialsOld or SetLocal fills it.
        /// Neither serialization nor CopyValues carries these fields, so a copy or a deserialized
        /// object starts at -1 again.
        /// </summary>
        internal int mMatHandrailID = -1;
        internal int mMatNewelID = -1;
        internal int mMatStavesID = -1;
        internal int mMatStepsID = -1;
        internal int mMatFlightpanelID = -1;
        internal int mMatCoveringID = -1;
        internal int mMatStringboardID = -1;

        /// <summary>
        /// Initial values used before any defaults are read. ReadDefaults has its own fallbacks for
        /// missing options, and some of them differ from these initial values.
        /// </summary>
        private eStairType mStairType    = eStairType.SolidStaircase;
        private double mStairHeight     = 2.8;
        /// <summary>
        /// ReadDefaults falls back to 0.95 rather than this 0.975 when the configuration has no
        /// width option.
        /// </summary>
        private double mStairWidth      = 0.975;
        private double mStairLength     = 3.0;
        private double mGoing            = 0.28;
        private double mStepHeight      = 0.18;
        /// <summary>
        /// The step count is not read or written as a default. Only serialization, CopyValues and
        /// the StairSteps property set it.
        /// </summary>
        private int    mStairSteps      = 20;
        private double mLevelStart      = 0.0;
        /// <summary>
        /// Both angles are copied by CopyValues but not written by GetObjectData, so a deserialized
        /// object has the initializer value 0.0.
        /// </summary>
        private double mAngleOnStarting = 0.0;
        private double mLevelEnd        = 2.8;
        private double mAngleOnEnd      = 0.0;
        private double mStepShoulder    = 0.02;
        /// <summary>
        /// ReadDefaults falls back to 0.025 rather than this 0.05 when the option is missing.
        /// </summary>
        private double mStepThickness   = 0.05;
        private double mFlightpanelThickness = 0.2;
        private double mStringboardThickness = 0.06;
        private double mDistanceStepToStringboard = 0.05;
        /// <summary>
        /// The wooden flag is neither serialized nor read or written as a default. It travels only
        /// through CopyValues, SetLocal and the WoodenStair property.
        /// </summary>
        private bool mWoodenStair = false;
        
        /// <summary>
        /// This field stays null until it is set or deserialized. CopyValues clones it only when
        /// the source has one.
        /// </summary>
        private Poly3 mInputPolygon   = null;
        private eStairSide mInputMode = eStairSide.Right;
        /// <summary>
        /// Each side gets its own HandrailProperties instance. CopyValues replaces these with
        /// clones, whereas SetLocal replaces them with the global object's references.
        /// </summary>
        private HandrailProperties mHandrailLeft = new HandrailProperties();
        private HandrailProperties mHandrailRight = new HandrailProperties();
        private bool mStairAperture      = true;
        private double mHeadway           = 2.0;
        private double mMinDistanceToNextLanding = 0.5;
        private bool mLevelChangeable     = false;
        private eReplacementViewType mReplacementViewType = eReplacementViewType.viewDefault;

        /// <summary>
        /// The preview host is assigned from outside through Preview3D. The preview stair is
        /// created lazily from this object by the two preview methods.
        /// </summary>
        private BrivelinPreview preview3D;
        private BaseStair previewObject;
        /// <summary>
        /// This list holds one Transform3D per material, kept in step by
        /// UpdatePerRunTransformations and exposed by TextureTransformList. Although it is
        /// readonly, the deserialization constructor may still replace it.
        /// </summary>
        private readonly Transform3DList trans3DColl = new Transform3DList();


        public BaseStairProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
            // The properties dialog for stairs is requested as a modal dialog.
            this.preferedPageDialog = PageDialogType.ModalDialog;
        }
            

        public BaseStairProperties(BaseStairProperties source)
            : base((AECProperties)source)
        {
            // Runs after the base copy. The field initializers have already created fresh
            // handrails and an empty transform list, which CopyValues then replaces or fills from
            // the source.
            BaseStairProperties.CopyValues(this, source);
        }


        // ***************************************************************************************
        #region serialization

        protected BaseStairProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Every key read here must match the key GetObjectData writes. GetValue throws when a
            // key is missing, and no try block guards these lines.
            this.trans3DColl = (Transform3DList)info.GetValue("trans3DColl", typeof(Transform3DList));
            this.mStairSteps = (int)info.GetValue("StairSteps", typeof(int));
            this.mStairHeight = (double)info.GetValue("StairHeight", typeof(double));
            this.mStairWidth = (double)info.GetValue("StairWidth", typeof(double));
            this.mStairLength = (double)info.GetValue("StairLength", typeof(double));
            this.mGoing = (double)info.GetValue("Going", typeof(double));
            this.mStepHeight = (double)info.GetValue("StepHeight", typeof(double));
            this.mLevelStart = (double)info.GetValue("LevelStart", typeof(double));
            this.mLevelEnd = (double)info.GetValue("LevelEnd", typeof(double));
            this.mInputPolygon = (Poly3)info.GetValue("InputPolygon", typeof(Poly3));
            this.mInputMode = (eStairSide)info.GetValue("InputMode", typeof(eStairSide));
            this.mStairType = (eStairType)info.GetValue("StairType", typeof(eStairType));
            this.mStepShoulder = (double)info.GetValue("StepShoulder", typeof(double));
            this.mStepThickness = (double)info.GetValue("StepThickness", typeof(double));
            this.mFlightpanelThickness = (double)info.GetValue("FlightpanelThickness", typeof(double));
            this.mStringboardThickness = (double)info.GetValue("StringboardThickness", typeof(double));
            this.mDistanceStepToStringboard = (double)info.GetValue("DistanceStepToStringboard", typeof(double));
            this.mHeadway = (double)info.GetValue("Headway", typeof(double));
            this.mStairAperture = (bool)info.GetValue("StairAperture", typeof(bool));
            this.mHandrailLeft     = (HandrailProperties)info.GetValue("HandrailLeft",    typeof(HandrailProperties));
            this.mHandrailRight    = (HandrailProperties)info.GetValue("HandrailRight",   typeof(HandrailProperties));
            this.mMinDistanceToNextLanding = (double)info.GetValue("MinDistanceToNextLanding", typeof(double));

            // SerializationInfo.GetValue throws when the key is absent, so a stream that lacks
            // LevelChangeable still loads and gets false.
            try
            {
                this.mLevelChangeable = (bool)info.GetValue("LevelChangeable", typeof(bool));
            }
            catch
            {
                this.mLevelChangeable = false;
            }

            // The same guard applies to streams without a ReplacementViewType entry, which then
            // get viewDefault.
            try
            {
                this.mReplacementViewType = (eReplacementViewType)info.GetValue("ReplacementViewType", typeof(eReplacementViewType));
            }
            catch
            {
                this.mReplacementViewType = eReplacementViewType.viewDefault;
            }
        }
        #endregion serialization
        // ***************************************************************************************


        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory cGroup = eventArgs.ConfigCategory;
            // Without a configuration category, no value is changed. The object only makes sure
            // materials exist and the transform list matches them, then reports false.
            if (cGroup == null)
            {
                if (materials.Count == 0)
                    this.CreateDefaultMaterials();
                this.UpdatePerRunTransformations();
                return false;
            }

            CyConfigOption cOpt;
            // Each option follows the same pattern: a present, non-null value is unboxed into the
            // field, otherwise a hard-coded fallback is used. Unboxing throws InvalidCastException
            // if the stored value has a different type.
            cOpt = cGroup.Options[DefaultSettings.StairType];
            if (cOpt != null && cOpt.Value != null)
                this.mStairType = (eStairType)cOpt.Value;
            else
                this.mStairType = eStairType.SolidStaircase;

            cOpt = cGroup.Options[DefaultSettings.StairHeight];
            if (cOpt != null && cOpt.Value != null)
                this.mStairHeight = (double)cOpt.Value;
            else
                this.mStairHeight = 2.8;

            cOpt = cGroup.Options[DefaultSettings.StairWidth];
            if (cOpt != null && cOpt.Value != null)
                this.mStairWidth = (double)cOpt.Value;
            else
                this.mStairWidth = 0.95;

            cOpt = cGroup.Options[DefaultSettings.StairLength];
            if (cOpt != null && cOpt.Value != null)
                this.mStairLength = (double)cOpt.Value;
            else
                this.mStairLength = 3.0;

            cOpt = cGroup.Options[DefaultSettings.StairGoing];
            if (cOpt != null && cOpt.Value != null)
                this.mGoing = (double)cOpt.Value;
            else
                this.mGoing = 0.28;

            cOpt = cGroup.Options[DefaultSettings.StairStepHeight];
            if (cOpt != null && cOpt.Value != null)
                this.mStepHeight = (double)cOpt.Value;
            else
                this.mStepHeight = 0.18;
            
            cOpt = cGroup.Options[DefaultSettings.StairLevelStart];
            if (cOpt != null && cOpt.Value != null)
                this.mLevelStart = (double)cOpt.Value;
            else
                this.mLevelStart = 0.0;
            
            cOpt = cGroup.Options[DefaultSettings.StairLevelEnd];
            if (cOpt != null && cOpt.Value != null)
                this.mLevelEnd = (double)cOpt.Value;
            else
                this.mLevelEnd = 2.8;
            
            cOpt = cGroup.Options[DefaultSettings.StairStepShoulder];
            if (cOpt != null && cOpt.Value != null)
                this.mStepShoulder = (double)cOpt.Value;
            else
                this.mStepShoulder = 0.02;

            cOpt = cGroup.Options[DefaultSettings.StairStepThickness];
            if (cOpt != null && cOpt.Value != null)
                this.mStepThickness = (double)cOpt.Value;
            else
                this.mStepThickness = 0.025;
            
            cOpt = cGroup.Options[DefaultSettings.StairFlightpanelThickness];
            if (cOpt != null && cOpt.Value != null)
                this.mFlightpanelThickness = (double)cOpt.Value;
            else
                this.mFlightpanelThickness = 0.2;

            cOpt = cGroup.Options[DefaultSettings.StairStringboardThickness];
            if (cOpt != null && cOpt.Value != null)
                this.mStringboardThickness = (double)cOpt.Value;
            else
                this.mStringboardThickness = 0.06;

            cOpt = cGroup.Options[DefaultSettings.StairDistanceStepToStringboard];
            if (cOpt != null && cOpt.Value != null)
                this.mDistanceStepToStringboard = (double)cOpt.Value;
            else
                this.mDistanceStepToStringboard = 0.05;

            cOpt = cGroup.Options[DefaultSettings.StairAperture];
            if (cOpt != null && cOpt.Value != null)
                this.mStairAperture = (bool)cOpt.Value;
            else
                this.mStairAperture = true;

            cOpt = cGroup.Options[DefaultSettings.StairHeadway];
            if (cOpt != null && cOpt.Value != null)
                this.mHeadway = (double)cOpt.Value;
            else
                this.mHeadway = 2.0;

            cOpt = cGroup.Options[DefaultSettings.MinDistanceToNextLanding];
            if (cOpt != null && cOpt.Value != null)
                this.mMinDistanceToNextLanding = (double)cOpt.Value;
            else
                this.mMinDistanceToNextLanding = 0.5;

            cOpt = cGroup.Options[DefaultSettings.LevelChangeable];
            if (cOpt != null && cOpt.Value != null)
                this.mLevelChangeable = (bool)cOpt.Value;
            else
                this.mLevelChangeable = false;

            cOpt = cGroup.Options[DefaultSettings.ReplacementViewType];
            if (cOpt != null && cOpt.Value != null)
                this.mReplacementViewType = (eReplacementViewType)cOpt.Value;
            else
                this.mReplacementViewType = eReplacementViewType.viewDefault;

            // Each handrail reads its own defaults from the same event arguments. Their results do
            // not affect the value returned below.
            bool result = this.mHandrailLeft.ReadDefaults(eventArgs);
            bool resultRight = this.mHandrailRight.ReadDefaults(eventArgs);

            // Read materials
            if (this.materials.Count > 0)
            {
                // Visual materials are disposed before the list is cleared, so replaced materials
                // do not keep their visual resources.
                this.materials.DisposeVisuMaterials();
                this.materials.Clear();
            }
            // One material is created per eStairMaterial value, in enum order. A user material
            // stored under this type description, subtype and index takes precedence, and
            // otherwise the database default named after the enum's full name and value is used.
            Array materialEnums = Enum.GetValues(typeof(eStairMaterial));
            for (int i = 0; i < materialEnums.Length; i++)
            {
                AECMaterial material = (AECMaterial)AECManager.UserMaterials[this.UniqueTypeDescription, this.subType, i];
                if (material == null)
                {
                    string matName = typeof(eStairMaterial).FullName + '.' + materialEnums.GetValue(i);
                    material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(matName), false, true);
                }
                // A material's position in the list equals its enum position, and GetMaterialsIDs
                // reads the list by the fixed indices 0 to 6.
                int j = this.materials.Add(material);
            }
            
            // The materials were just rebuilt, so the transform list is brought back to one entry
            // per material.
            this.UpdatePerRunTransformations();
            return true;
        }


        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Without a category, nothing is written, including materials, and the method returns
            // false.
            CyConfigCategory cGroup = eventArgs.ConfigCategory;
            if (cGroup == null)
                return false;

            CyConfigOption cOpt;
            // The two-argument option lookup is used for every setting. A null result skips just
            // that setting.
            cOpt = cGroup.Options[DefaultSettings.StairType, true];
            if (cOpt != null)
                cOpt.Value = this.mStairType;

            cOpt = cGroup.Options[DefaultSettings.StairHeight, true];
            if (cOpt != null)
                cOpt.Value = this.mStairHeight;
            
            cOpt = cGroup.Options[DefaultSettings.StairWidth, true];
            if (cOpt != null)
                cOpt.Value = this.mStairWidth;
            
            cOpt = cGroup.Options[DefaultSettings.StairLength, true];
            if (cOpt != null)
                cOpt.Value = this.mStairLength;
            
            cOpt = cGroup.Options[DefaultSettings.StairGoing, true];
            if (cOpt != null)
                cOpt.Value = this.mGoing;
            
            cOpt = cGroup.Options[DefaultSettings.StairStepHeight, true];
            if (cOpt != null)
                cOpt.Value = this.mStepHeight;
            
            cOpt = cGroup.Options[DefaultSettings.StairLevelStart, true];
            if (cOpt != null)
                cOpt.Value = this.mLevelStart;
            
            cOpt = cGroup.Options[DefaultSettings.StairLevelEnd, true];
            if (cOpt != null)
                cOpt.Value = this.mLevelEnd;
            
            cOpt = cGroup.Options[DefaultSettings.StairStepShoulder, true];
            if (cOpt != null)
                cOpt.Value = this.mStepShoulder;
            
            cOpt = cGroup.Options[DefaultSettings.StairStepThickness, true];
            if (cOpt != null)
                cOpt.Value = this.mStepThickness;
            
            cOpt = cGroup.Options[DefaultSettings.StairFlightpanelThickness, true];
            if (cOpt != null)
                cOpt.Value = this.mFlightpanelThickness;
            
            cOpt = cGroup.Options[DefaultSettings.StairStringboardThickness, true];
            if (cOpt != null)
                cOpt.Value = this.mStringboardThickness;
            
            cOpt = cGroup.Options[DefaultSettings.StairDistanceStepToStringboard, true];
            if (cOpt != null)
                cOpt.Value = this.mDistanceStepToStringboard;
            
            cOpt = cGroup.Options[DefaultSettings.StairAperture, true];
            if (cOpt != null)
                cOpt.Value = this.mStairAperture;
            
            cOpt = cGroup.Options[DefaultSettings.StairHeadway, true];
            if (cOpt != null)
                cOpt.Value = this.mHeadway;

            cOpt = cGroup.Options[DefaultSettings.MinDistanceToNextLanding, true];
            if (cOpt != null)
                cOpt.Value = this.mMinDistanceToNextLanding;

            cOpt = cGroup.Options[DefaultSettings.LevelChangeable, true];
            if (cOpt != null)
                cOpt.Value = this.mLevelChangeable;

            cOpt = cGroup.Options[DefaultSettings.ReplacementViewType, true];
            if (cOpt != null)
                cOpt.Value = this.mReplacementViewType;

            // Each handrail writes its own options into the same category. Their results are not
            // combined into the return value.
            bool result = this.mHandrailLeft.WriteDefaults(eventArgs);
            bool resultRight = this.mHandrailRight.WriteDefaults(eventArgs);

            // Write materials
            for (int i = 0; i < this.materials.Count; i++)
            {
                // Each material is stored under the same type description, subtype and index key
                // that ReadDefaults uses for its lookup, so the next ReadDefaults finds it.
                AECManager.UserMaterials.Add(new AECMaterialContainerElement(this.UniqueTypeDescription, this.subType, i, this.materials[i] as AECMaterial));
            }

            // The result reflects only whether the configuration could persist the changes.
            return cGroup.Configuration.PersistChanges();
        }
		

        // ***************************************************************************************
        #region CyCopyableObject Members

        /// <summary>
        /// For serialization
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // call the base class GetObjectData method
            base.GetObjectData(info, context);

            // These keys must stay in sync with the deserialization constructor. The material ids,
            // both angles and the wooden flag are not written here.
            info.AddValue("trans3DColl", this.trans3DColl);
            info.AddValue("StairSteps", this.mStairSteps);
            info.AddValue("StairHeight", this.mStairHeight);
            info.AddValue("StairWidth", this.mStairWidth);
            info.AddValue("StairLength", this.mStairLength);
            info.AddValue("Going", this.mGoing);
            info.AddValue("StepHeight", this.mStepHeight);
            info.AddValue("LevelStart", this.mLevelStart);
            info.AddValue("LevelEnd", this.mLevelEnd);
            info.AddValue("InputPolygon", this.mInputPolygon);
            info.AddValue("InputMode", this.mInputMode);
            info.AddValue("StairType", this.mStairType);
            info.AddValue("StepShoulder", this.mStepShoulder);
            info.AddValue("StepThickness", this.mStepThickness);
            info.AddValue("FlightpanelThickness", this.mFlightpanelThickness);
            info.AddValue("StringboardThickness", this.mStringboardThickness);
            info.AddValue("DistanceStepToStringboard", this.mDistanceStepToStringboard);
            info.AddValue("Headway", this.mHeadway);
            info.AddValue("StairAperture", this.mStairAperture);
            info.AddValue("HandrailLeft", this.mHandrailLeft);
            info.AddValue("HandrailRight", this.mHandrailRight);
            info.AddValue("MinDistanceToNextLanding", this.mMinDistanceToNextLanding);
            info.AddValue("LevelChangeable", this.mLevelChangeable);
            info.AddValue("ReplacementViewType", this.mReplacementViewType);
        }

        public override object Clone()
        {
            // The copy is made through the copy constructor, so it gets cloned handrails and
            // polygon plus its own transform list.
            return new BaseStairProperties(this);
        }

        /// <summary>
        /// Shared by the copy constructor and CopyValuesTo, this copies every stair value except
        /// the cached material ids, which are left to GetMaterialsIDs or SetLocal.
        /// </summary>
        private static void CopyValues(BaseStairProperties destination, BaseStairProperties source)
        {
            destination.mStairHeight = source.mStairHeight;
            destination.mStairWidth = source.mStairWidth;
            destination.mStairLength = source.mStairLength;
            destination.mGoing = source.mGoing;
            destination.mStepHeight = source.mStepHeight;
            destination.mStairSteps = source.mStairSteps;
            destination.mLevelStart = source.mLevelStart;
            destination.mLevelEnd = source.mLevelEnd;
            // When the source polygon is null, the destination keeps whatever polygon it already
            // had.
            if (source.mInputPolygon != null)
                destination.mInputPolygon = source.mInputPolygon.Clone() as Poly3;
            destination.mInputMode = source.mInputMode;
            destination.mAngleOnStarting = source.mAngleOnStarting;
            destination.mAngleOnEnd = source.mAngleOnEnd;
            destination.mStairType = source.mStairType;
            destination.mStepShoulder = source.mStepShoulder;
            destination.mStepThickness = source.mStepThickness;
            destination.mFlightpanelThickness = source.mFlightpanelThickness;
            destination.mStringboardThickness = source.mStringboardThickness;
            destination.mDistanceStepToStringboard = source.mDistanceStepToStringboard;
            destination.mHeadway = source.mHeadway;
            destination.mStairAperture = source.mStairAperture;
            destination.mWoodenStair = source.mWoodenStair;
            // Handrails are cloned rather than shared, so later edits to the destination do not
            // reach the source. SetLocal, by contrast, shares them.
            destination.mHandrailLeft = source.mHandrailLeft.Clone() as HandrailProperties;
            destination.mHandrailRight = source.mHandrailRight.Clone() as HandrailProperties;
            destination.mMinDistanceToNextLanding = source.mMinDistanceToNextLanding;
            destination.mLevelChangeable = source.mLevelChangeable;
            destination.mReplacementViewType = source.mReplacementViewType;
            // Values are copied into the destination's existing list, because that field cannot be
            // reassigned outside a constructor.
            destination.trans3DColl.CopyValuesFrom(source.trans3DColl);
        }

        public override void CopyValuesTo(CyDialogData destination)
        {
            // A null destination is an argument error, whereas a wrong type is silently ignored
            // below.
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            // if source and target are the same, there is no need to copy
            if (destination == this)
                return;

            BaseStairProperties destinationAsTS = destination as BaseStairProperties;
            // A destination of another type receives nothing at all, not even the base class
            // values, because the method returns before calling the base.
            if (destinationAsTS == null)
                return;

            base.CopyValuesTo(destination);
            BaseStairProperties.CopyValues(destinationAsTS, this);
        }
        #endregion CyCopyableObject Members
        // ***************************************************************************************


        /// <summary>
        /// Preview visualization object
        /// </summary>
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

        /// <summary>
        /// CreatePreviewObject uses the values of this to create the preview object.
        /// </summary>
        public object PreviewObject
        {
            get
            {
                return this.previewObject;
            }
        }

        /// <summary>
        /// CAD object create method.
        /// Create a new object and add it to the visualization layer.
        /// </summary>
        public void CreatePreviewObject()
        {
            // Nothing happens until a preview host has been assigned. The preview stair is built
            // from this object only on the first call; later calls redraw it without applying
            // changed values, which UpdatePreviewObject does.
            if (this.preview3D != null)
            {
                if (this.previewObject == null)
                {
                    this.previewObject = new BaseStair(this);
                    this.preview3D.Tag = this.previewObject;
                }  
                // The scene is cleared first so that the new visualization replaces the old one
                // instead of being drawn alongside it.
                this.preview3D.Scene.ClearScene();
                this.preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
                this.preview3D.ShowAll();
            }
        }

        /// <summary>
        /// CAD object update method.
        /// </summary>
        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            // Any failure while rebuilding the preview is logged as an error and not rethrown, so
            // the dialog keeps running.
            try
            {
                if (this.preview3D != null)
                {
                    if (this.previewObject == null)
                    {
                        this.previewObject = new BaseStair(this);
                        this.preview3D.Tag = this.previewObject;
                    }
                    else
                    {
                        // An existing preview stair takes the current values from this object
                        // before it is drawn again. A freshly created one already has them from
                        // its constructor.
                        bool result = this.previewObject.ApplyDataToObject(this, eventArgs);
                    }

                    this.preview3D.Scene.ClearScene();
                    this.preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
                    // This method refreshes the view, whereas CreatePreviewObject shows
                    // everything.
                    this.preview3D.Refresh();
                }
            }
            catch (Exception err)
            {
                Logging.Log(this, CyCoreErrorMessages.ErrorWhileUpdatingPreview, err, LoggingType.Error);
            }
        }

        /// <summary>
        /// Called when the properties dialog wants to display the object specific dialog pages. Override this method to add
        /// your own pages and allow your custom user object to respond to the dialog.
        /// Return null if the object dialog controller could not be created.
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // The method adds no pages itself. It fires the adding and added events with the same
            // arguments so listeners can add pages, and it always reports success.
            AddDialogPagesEventArgs addingDialogPagesArgs = new AddDialogPagesEventArgs(args);
            
            FireAddingDialogPages(addingDialogPagesArgs);
            
            this.FireAddedDialogPages(addingDialogPagesArgs);

            return true;
        }


        /// <summary>
        /// Makes sure the transform list has one entry per material. An empty list with seven
        /// materials gets seven new entries, one per pass. With equal counts, every entry is
        /// replaced by a fresh Transform3D, which resets texture placement.
        /// </summary>
        private void UpdatePerRunTransformations()
        {
            for (int i = 0; i < this.Materials.Count; i++)
            {
                if (this.trans3DColl.Count != this.Materials.Count)
                    this.trans3DColl.Add(new Transform3D());
                else
                    this.trans3DColl[i] = new Transform3D();
            }
        }

        /// <summary>
        /// This copies another object's cached material ids directly, with no lookup into the
        /// material list. A null source throws inside the try block and is logged rather than
        /// propagated.
        /// </summary>
        internal void AssignMaterialsOld(BaseStairProperties src)
        {
            try
            {
                this.mMatHandrailID = src.mMatHandrailID;
                this.mMatNewelID = src.mMatNewelID;
                this.mMatStavesID = src.mMatStavesID;
                this.mMatCoveringID = src.mMatCoveringID;
                this.mMatStepsID = src.mMatStepsID;
                this.mMatStringboardID = src.mMatStringboardID;
                this.mMatFlightpanelID = src.mMatFlightpanelID;
            }
            catch (Exception err)
            {
                Logging.Log(this, CyCoreErrorMessages.IndexOutsideOfArray, err, LoggingType.Error);
            }
        }

        /// <summary>
        /// Reads the visual material index of list entries 0 to 6, in the enum order that
        /// ReadDefaults creates. With fewer than seven materials, the first missing index throws,
        /// and the error is logged. Ids read before that index hold new values, while the rest keep
        /// their previous ones.
        /// </summary>
        internal void GetMaterialsIDs()
        {
            try
            {
                this.mMatHandrailID = this.Materials[0].VisuMaterialIndex;
                this.mMatNewelID = this.Materials[1].VisuMaterialIndex;
                this.mMatStavesID = this.Materials[2].VisuMaterialIndex;
                this.mMatCoveringID = this.Materials[3].VisuMaterialIndex;
                this.mMatStepsID = this.Materials[4].VisuMaterialIndex;
                this.mMatStringboardID = this.Materials[5].VisuMaterialIndex;
                this.mMatFlightpanelID = this.Materials[6].VisuMaterialIndex;
            }
            catch (Exception err)
            {
                Logging.Log(this, CyCoreErrorMessages.IndexOutsideOfArray, err, LoggingType.Error);
            }
        }

        /// <summary>
        /// Before the flights are built: the material ids are cached once here, as the flights
        /// (derived, mIsLandingFlight) do not look them up themselves.
        /// </summary>
        internal void CheckValues()
        {
            // Materials must already be in place, for example through ReadDefaults or
            // CreateDefaultMaterials. With an empty list, the lookup fails, is logged, and the ids
            // keep their previous values.
            this.GetMaterialsIDs();
        }

        /// <summary>
        /// A flight of a landing stair takes the values all its flights share from the whole
        /// stair: material ids, thicknesses, width, handrails, type; its levels, steps and going
        /// stay its own.
        /// </summary>
        internal void SetLocal(BaseStairProperties global)
        {
            // Only material ids, type, width, thicknesses, the wooden flag and the handrails are
            // taken over. Levels, step count, going and step height remain those of this flight.
            this.mMatHandrailID = global.mMatHandrailID;
            this.mMatNewelID = global.mMatNewelID;
            this.mMatStavesID = global.mMatStavesID;
            this.mMatStepsID = global.mMatStepsID;
            this.mMatFlightpanelID = global.mMatFlightpanelID;
            this.mMatCoveringID = global.mMatCoveringID;
            this.mMatStringboardID = global.mMatStringboardID;
            this.mStairType = global.mStairType;
            this.mStairWidth = global.mStairWidth;
            this.mStepShoulder = global.mStepShoulder;
            this.mStepThickness = global.mStepThickness;
            this.mFlightpanelThickness = global.mFlightpanelThickness;
            this.mStringboardThickness = global.mStringboardThickness;
            this.mDistanceStepToStringboard = global.mDistanceStepToStringboard;
            this.mWoodenStair = global.mWoodenStair;
            // Handrails are assigned by reference, so the flight and the whole stair share the
            // same HandrailProperties objects, and a change through either one shows in both.
            this.mHandrailLeft = global.mHandrailLeft;
            this.mHandrailRight = global.mHandrailRight;
        }

        public double GetRiseToRunRatio()
        {
            // The result is a sum, twice the step height plus the going, not a quotient. With the
            // defaults 0.18 and 0.28 it is 2 × 0.18 + 0.28 = 0.64.
            return (2.0 * this.mStepHeight) + this.mGoing;
        }

        // ***************************************************************************************
        #region Getter/Setter

        public double MinDistanceToNextLanding
        {
            get
            {
                return this.mMinDistanceToNextLanding;
            }
            set
            {
                this.mMinDistanceToNextLanding = value;
            }
        }

        /// <summary>
        /// Method which detects whether a stair is a wooden stair or not
        /// </summary>
        public bool WoodenStair
        {
            get
            {
                return this.mWoodenStair;
            }
            set
            {
                this.mWoodenStair = value;
            }
        }

        /// <summary>
        /// Properties of the left handrail
        /// </summary>
        public HandrailProperties HandrailLeft
        {
            get
            {
                return this.mHandrailLeft;
            }
            set
            {
                // The setter stores the given reference without copying it.
                this.mHandrailLeft = value;
            }
        }

        /// <summary>
        /// Properties of the right handrail
        /// </summary>
        public HandrailProperties HandrailRight
        {
            get
            {
                return this.mHandrailRight;
            }
            set
            {
                this.mHandrailRight = value;
            }
        }

        /// <summary>
        /// Property for defining whether the created stair is a stair with an opening
        /// </summary>
        public bool StairAperture
        {
            get
            {
                return this.mStairAperture;
            }
            set
            {
                this.mStairAperture = value;
            }
        }

        /// <summary>
        /// <para>Property for defining the vertical distance between two flights, where they intersect</para>
        /// </summary>
        public double Headway
        {
            get
            {
                return this.mHeadway;
            }
            set
            {
                this.mHeadway = value;
            }
        }

        /// <summary>
        /// Property for defining the StairType 
        /// </summary>
        public eStairType StairType
        {
            get
            {
                return this.mStairType;
            }
            set
            {
                this.mStairType = value;
            }
        }

        /// <summary>
        /// Property for defining the stair height of a staircase
        /// </summary>
        public double StairHeight
        {
            get
            {
                return this.mStairHeight;
            }
            set
            {
                this.mStairHeight = value;
            }
        }
        
        /// <summary>
        /// Property for defining the stair widht
        /// </summary>
        public double StairWidth
        {
            get
            {
                return this.mStairWidth;
            }
            set
            {
                this.mStairWidth = value;
            }
        }

        /// <summary>
        /// Property for defining the stair length
        /// </summary>
        public double StairLength
        {
            get
            {
                return this.mStairLength;
            }
            set
            {
                this.mStairLength = value;
            }
        }

        /// <summary>
        /// Property for defining the going
        /// </summary>
        public double Going
        {
            get
            {
                return this.mGoing;
            }
            set
            {
                this.mGoing = value;
            }
        }

        /// <summary>
        /// Property for definiing the step height
        /// </summary>
        public double StepHeight
        {
            get
            {
                return this.mStepHeight;
            }
            set
            {
                this.mStepHeight = value;
            }
        }

        /// <summary>
        /// Property for defining the stair steps shoulder width
        /// </summary>
        public double StepShoulder
        {
            get
            {
                return this.mStepShoulder;
            }
            set
            {
                this.mStepShoulder = value;
            }
        }

        /// <summary>
        /// Property for defining step thickness
        /// </summary>
        public double StepThickness
        {
            get
            {
                return this.mStepThickness;
            }
            set
            {
                this.mStepThickness = value;
            }
        }

        /// <summary>
        /// Property for defining the flightpanel thickness
        /// </summary>
        public double FlightpanelThickness
        {
            get
            {
                return this.mFlightpanelThickness;
            }
            set
            {
                this.mFlightpanelThickness = value;
            }
        }

        /// <summary>
        /// Property for defining the stringboard thickness
        /// </summary>
        public double StringboardThickness
        {
            get
            {
                return this.mStringboardThickness;
            }
            set
            {
                this.mStringboardThickness = value;
            }
        }

    /// <summary>
    /// Property for defining the distance between step and stringboard
    /// </summary>
    public double DistanceStepToStringboard
    {
      get
      {
        return this.mDistanceStepToStringboard;
      }
      set
      {
        this.mDistanceStepToStringboard = value;
      }
    }

        /// <summary>
        /// Property for definig the number of stair steps
        /// </summary>
        public int StairSteps
        {
            get
            {
                return this.mStairSteps;
            }
            set
            {
                // The count is stored as given. This class does not recompute it from StairHeight
                // and StepHeight.
                this.mStairSteps = value;
            }
        }

        /// <summary>
        /// Property for defining the level of the stair start
        /// </summary>
        public double LevelStart
        {
            get
            {
                return this.mLevelStart;
            }
            set
            {
                this.mLevelStart = value;
            }
        }

        /// <summary>
        /// Property for definig the level of the stair last step
        /// </summary>
        public double LevelEnd
        {
            get
            {
                return this.mLevelEnd;
            }
            set
            {
                this.mLevelEnd = value;
            }
        }

    /// <summary>
    /// Property for a stairs defining polygon
    /// </summary>
    public Poly3 InputPolygon
    {
      get
      {
        return this.mInputPolygon;
      }
      set
      {
        // The setter stores the reference, whereas CopyValues clones the polygon.
        this.mInputPolygon = value;
      }
    }

    /// <summary>
    /// Property for defining the way in which the stair should be orientated, parallel to the right wall, left wall or the stair center axis
    /// </summary>
    public eStairSide InputMode
    {
      get
      {
        return this.mInputMode;
      }
      set
      {
        this.mInputMode = value;
      }
    }

        /// <summary>
        /// Property for defining the angle between the stair center axis vector and the vector from the stair corner polygon p0 to p1 
        /// </summary>
        public double AngleOnStarting
        {
            get
            {
                return this.mAngleOnStarting;
            }
            set
            {
                this.mAngleOnStarting = value;
            }
        }

        /// <summary>
        /// Property for defining the angle between the stair center axis vector and the vector from the stair corner polygon p2 to p3
        /// </summary>
        public double AngleOnEnd
        {
            get
            {
                return this.mAngleOnEnd;
            }
            set
            {
                this.mAngleOnEnd = value;
            }
        }

        /// <summary>
        /// Property for defining whether the stair levels of start and and are changable
        /// </summary>
        public bool LevelChangeable
        {
            get
            {
                return this.mLevelChangeable;
            }
            set
            {
                this.mLevelChangeable = value;
            }
        }

        /// <summary>
        /// Property for defining whether the replacement view of a stair should be the default or an octagon view
        /// </summary>
        public eReplacementViewType ReplacementViewType
        {
            get
            {
                return this.mReplacementViewType;
            }
            set
            {
                this.mReplacementViewType = value;
            }
        }

        #endregion Getter/Setter
        // ***************************************************************************************



        /// <summary>
        /// Create default materials on runtime
        /// </summary>
        public override void CreateDefaultMaterials()
        {
            // Unlike ReadDefaults, this ignores user-stored materials and names each default
            // through the resource format string. It does not resize the transform list; on the
            // null-category path, ReadDefaults does that right after calling it.
            if (this.materials.Count > 0)
            {
                this.materials.DisposeVisuMaterials();
                materials.Clear();
            }

            foreach (eStairMaterial mat in Enum.GetValues(typeof(eStairMaterial)))
            {
                // The format string receives the enum value, which yields one name per
                // eStairMaterial entry in enum order.
                string matName = string.Format(Brivelin.CyAEC.Resources.Strings.StairMaterials_0_, mat);
                AECMaterial material = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(matName), false, true);
                this.materials.Add(material);
            }
        }

        public override Transform3DList TextureTransformList
        {
            get 
            {
                // This returns the live list, not a copy, so callers that change it change this
                // object's texture transforms.
                return this.trans3DColl;
            }
        }
    }
    #endregion BStairProperties
    // ****************************************************************************************************************
}
