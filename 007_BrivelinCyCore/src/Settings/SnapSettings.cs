using System;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;

using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Object that contains the snap settings, derived from <see cref="CyDialogData"/>
    /// </summary>
    public class SnapSettings : 
        CyDialogData, 
        ICyDialogPageProvider,
        ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Specifies the type of the objects used in double click functionality
        /// </summary>
        public enum SnapableObjectType
        {
            /// <summary>Any object</summary>
            Object, 

            /// <summary>Column</summary>
            Column, 

            /// <summary>Door</summary>
            Door, 

            /// <summary>Label</summary>
            Label, 

            /// <summary>Roof</summary>
            Roof, 
            
            /// <summary>Wall</summary>
            Wall, 
            
            /// <summary>Window</summary>
            Window
        }

        /// <summary>Initializes basic settings</summary>
        public SnapSettings()
        {
            // Defaults used until ReadDefaults loads the configuration; the fallbacks read there
            // for missing keys match these except for the radius.
            enabled = true;
            snapRadius = 10;
            snapHelper = true;
            snapPoints = true;
            snapLines = true;
            // The list is unique so the same type is never stored twice, whether it comes from
            // configuration, a copy or the category tree.
            snapables = new TypeList();
            snapables.IsUnique = true;
        }

        /// <summary>
        /// Copy constructor, performs deep copy.
        /// </summary>
        /// <param name="source">Source <see cref="SnapSettings"/></param>
        public SnapSettings(SnapSettings source)
            : base(source)
        {
            // The list is created before copying because the private CopyValuesTo clears and
            // refills the target's list rather than sharing the source's.
            snapables = new TypeList();
            snapables.IsUnique = true;
            source.CopyValuesTo(this);
        }

        #region Members

        #region Enabled
        private bool enabled;

        /// <summary>
        /// Specifies if the snap owner should be enabled.
        /// </summary>
        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; }
        }
        #endregion

        #region SnapRadius
        private int snapRadius;

        /// <summary>
        /// Specifies within how many pixels (in screen space) the mouse cursor must
        /// stand to "snap" about an object.
        /// </summary>
        public int SnapRadius
        {
            get { return snapRadius; }
            set
            {
                // The value is clamped to 1..100 pixels; for example 0 becomes 1 and 250 becomes
                // 100.
                snapRadius = value;
                if (snapRadius < 1)
                    snapRadius = 1;
                if (snapRadius > 100)
                    snapRadius = 100;
            }
        }
        #endregion

        #region SnapHelperObjects
        private bool snapHelper;
        
        /// <summary>
        /// Specifies if the owner's helper objects should be snapped.
        /// </summary>
        public bool SnapHelperObjects
        {
            get { return snapHelper; }
            set { snapHelper = value; }
        }
        #endregion

        #region SnapLineEndpoints
        private bool snapPoints;
        
        /// <summary>
        /// Specifies if lines' endpoints should be snapped. This setting applies
        /// when snapping to cursors.
        /// </summary>
        public bool SnapLineEndpoints
        {
            get { return snapPoints; }
            set { snapPoints = value; }
        }
        #endregion

        #region SnapLines
        private bool snapLines;
        
        /// <summary>
        /// Specifies if lines should be snapped in terms of end points and mid points.
        /// </summary>
        public bool SnapLines
        {
            get { return snapLines; }
            set { snapLines = value; }
        }
        #endregion

        #region RadialGrid
        private bool radialGridEnabled;
        private bool radialProjectPoint;

        /// <summary>
        /// Specifies if the radial grid is snapped to (the Control key inverts it).
        /// </summary>
        public bool RadialGridEnabled
        {
            get { return radialGridEnabled; }
            set { radialGridEnabled = value; }
        }

        /// <summary>
        /// Specifies if a point snapped to the radial grid is projected onto its circle.
        /// </summary>
        public bool RadialProjectPoint
        {
            get { return radialProjectPoint; }
            set { radialProjectPoint = value; }
        }
        #endregion

        #region SnapableObjects
        private TypeList snapables;

        /// <summary>
        /// List of snapable objects represented as <see cref="Type"/>s.
        /// </summary>
        public TypeList SnapableObjects
        {
            get { return snapables; }
        }
        #endregion

        #endregion
        #region Methods
        /// <summary>
        /// Copies all member values to the specified target object.
        /// </summary>
        /// <param name="destination">Destination object</param>
        public override void CopyValuesTo(
            CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination");

            // Copying onto itself would clear the list it is iterating, so it returns early.
            if (destination == this)
                return;

            SnapSettings setting = destination as SnapSettings;
            // A target of another CyDialogData type is ignored silently instead of raising an
            // error.
            if (setting == null)
                return;

            CopyValuesTo(setting);
        }

        /// <summary>
        /// Reads settings from config file
        /// </summary>
        /// <param name="eventArgs">Event arguments</param>
        /// <returns>True on success, otherwise false</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            // With no category the list is filled from the category dictionary, but only when
            // empty, so the tree has entries to show; false still reports that nothing was read.
            if (category == null)
            {
                // we have to initialize the list here to make sure that we have
                // something to show in the category tree
                if (snapables.Count == 0)
                    Application.CategoryDict.FillTypeList(snapables);

                return false;
            }

            this.enabled = category.GetValue("enabled", true);
            this.snapHelper = category.GetValue("snapHelper", true);
            this.snapPoints = category.GetValue("snapPoints", true);
            this.snapLines = category.GetValue("snapLines", true);
            // This bypasses the SnapRadius setter, so a stored value outside 1..100 is kept
            // unclamped.
            this.snapRadius = category.GetValue("snapRadius", 5);

            int index = 0;

            // Types are stored as numbered options "snap", separator, index, for example "snap" +
            // separator + "0", "snap" + separator + "1", and reading stops at the first gap.
            CyConfigOption option = category.Options[string.Format("snap{0}{1}",
                CyConfig.DefaultTypeSubTypeSeparator, index)];

            // The default list is cleared only when at least one stored type exists, so a category
            // with no stored types keeps the defaults.
            if (option != null && option.Value != null)
                // first remove default extensions
                this.snapables.Clear();

            while (option != null && option.Value != null)
            {
                Type type = Type.GetType((string)option.Value);

                // A type name that no longer resolves is skipped, but the index still advances so
                // later entries are read.
                if (type != null)
                    this.snapables.Add(type);

                ++index;

                option = category.Options[string.Format("snap{0}{1}",
                    CyConfig.DefaultTypeSubTypeSeparator, index)];
            }

            return true;
        }

		/// <summary>
		/// Writes settings to config file.
		/// </summary>
		/// <param name="eventArgs">Event arguments</param>
		/// <returns>True on success, otherwise false</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
                return false;

            // All options are cleared first so leftover "snap" entries from a longer earlier list
            // cannot be read back after the gap check.
            category.Options.Clear();

            category.SetValue("enabled", this.enabled);
            category.SetValue("snapHelper", this.snapHelper);
            category.SetValue("snapPoints", this.snapPoints);
            category.SetValue("snapLines", this.snapLines);
            category.SetValue("snapRadius", this.snapRadius);

            int index = 0;

            foreach (Type type in this.snapables)
            {
                CyConfigOption option = category.Options[string.Format("snap{0}{1}",
                    CyConfig.DefaultTypeSubTypeSeparator, index), true];

                // The index advances only when an option was created, so the written keys stay
                // contiguous for ReadDefaults.
                if (option != null)
                {
                    option.Value = Util.GetSmartTypeDescription(type);
                    ++index;
                }
            }

            return category.Configuration.PersistChanges();
        }

        /// <summary>
        /// Add dialog pages.
        /// </summary>
        /// <param name="args">Arguments</param>
        /// <returns>True on success, otherwise false</returns>
        public bool AddDialogPages(
            CyDialogPageArgs args)
        {
            if (args == null)
                return false;

            // create dialog page
            SnapSettingsPage page = new SnapSettingsPage(true);

            // The page is built pre-initialized, so only its size and text come from resources at
            // this point.
            page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.placeholder.bmp");
            page.TreeImage = null;

            // add to page node
            if (args.ParentPageNode != null)
                args.ParentPageNode.PageNodes.Add(page);
            else
                args.PageContainer.PageNodes.Add(page);

            return true;
        }

        /// <summary>
        /// Creates a deep copy of this object.
        /// </summary>
        /// <returns>Cloned object</returns>
        public override object Clone()
        {
            return new SnapSettings(this);
        }

        private void CopyValuesTo(
            SnapSettings setting)
        {
            // common members
            setting.enabled = this.enabled;
            setting.snapRadius = this.snapRadius;
            setting.snapHelper = this.snapHelper;
            setting.snapPoints = this.snapPoints;
            setting.snapLines = this.snapLines;
            // An existing list is reused and cleared so that its IsUnique setting survives the
            // copy.
            if (setting.snapables == null)
            {
                setting.snapables = new TypeList();
            }
            else
            {
                setting.snapables.Clear();
            }
            foreach (Type type in this.snapables)
            {
                int addind = setting.snapables.Add(type);
            }
        }
        #endregion
    }
}
