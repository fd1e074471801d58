/*
 * Holds the settings shared by guides (guide type, line type, a line style and an angle) and
 * offers them to the settings dialog. GuideProperties copies itself through CopyTo, serializes its
 * line style, reads and writes the line-style defaults, and adds one GuidePropertyPage bound to
 * itself. The page previews the line style and shows the angle field only for Angular lines.
 * Through UpdateDialogData it moves values between the controls and the data in either direction.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore.Guides
{

    [Serializable]
    public class GuideProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {

        // -------
        // MEMBERS
        // -------

        /// <exclude/>
        private GuideType guideType;
        /// <exclude/>
        private GuideLineType lineType;
        /// <exclude/>
        private LineProperties lineProps;
        /// <exclude/>
        private double angle;


        /// <exclude/>
        public GuideProperties()
            : base(typeof(BGuide), 0)
        {
            this.lineProps = new LineProperties();
            this.lineProps.Width = 0.01f;  // 10 µm
        }

        /// <exclude/>
        public GuideProperties(GuideProperties source)
            : base(source)
        {
            if (source == null)
                throw new BaseArgumentNullException(@"source", @"The source properties must not be null.");

            // A fresh LineProperties is created first because CopyTo fills the destination's
            // existing instance rather than handing over the source's.
            this.lineProps = new LineProperties();
            source.CopyTo(this);
        }

        /// <exclude/>
        protected GuideProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Only lineProps is restored from the stream; GetObjectData below writes no other
            // field of this class.
            this.lineProps = info.GetValue(@"lineProps", typeof(LineProperties)) as LineProperties;
        }

        // ----------
        // PROPERTIES
        // ----------

        /// <summary>
        /// The GuideType.
        /// </summary>
        public GuideType GuideType
        {
            get { return this.guideType; }
            set { this.guideType = value;}
        }

        /// <summary>
        /// The GuideLineType.
        /// </summary>
        public GuideLineType LineType
        {
            get { return this.lineType; }
            set { this.lineType = value;}
        }

        /// <summary>
        /// Gets or sets the linetProps.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), @"strLineProperties", AssignablePropertyType.Any)]
        public LineProperties LineProps
        {
            get { return this.lineProps; }
            set { this.lineProps = value; }
        }

        /// <summary>
        /// Gets or sets the angle.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), @"strAngle", AssignablePropertyType.Dimension)]
        public double Angle
        {
            get { return this.angle; }
            set { angle = value; }
        }

        // ------
        // Inharited Stuff
        // ------



        /// <exclude/>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException(@"destination");

            // Copying onto itself does nothing, and a destination of another data type is refused
            // with an exception.
            if (destination == this)
                return;

            GuideProperties dest = destination as GuideProperties;
            if (dest == null)
                throw new BaseArgumentException(@"destination");

            this.CopyTo(dest);
        }

        /// <exclude/>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // A null argument adds no page and reports false.
            if (args == null)
                return false;

            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

            this.FireAddingDialogPages(eventArgs);

            GuidePropertyPage page = new GuidePropertyPage();
            page.SetDataReference(this);
            page.TreeImage = ResourceHelper.LoadBitmap(@"ICOGuideSettingsPage.ico");
            page.ListImage = ResourceHelper.LoadBitmap(@"ICOGuideSettingsPageTab.ico");
            // The page goes under the given parent node, or at the top of the container when there
            // is none.
            if (args.ParentPageNode != null)
                args.ParentPageNode.PageNodes.Add(page);
            else
                args.PageContainer.PageNodes.Add(page);

            this.FireAddedDialogPages(eventArgs);

            return true;
        }

        /// <exclude/>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Without a configuration category nothing is read; only the line style takes
            // defaults, while the type and angle keep their values.
            if (eventArgs.ConfigCategory == null)
                return false;

            this.lineProps.ReadDefaults(eventArgs);
            return true;
        }

        /// <exclude/>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category == null)
                return false;

            // PersistChanges is evaluated first in the && below, so the configuration is saved
            // even when the line-style write failed.
            bool success = this.lineProps.WriteDefaults(eventArgs);

            // The result reports whether both the line style and the configuration were written.
            return category.Configuration.PersistChanges() && success;
        }

        /// <exclude/>
        public override object Clone()
        {
            // Goes through the copy constructor, so the clone gets its own LineProperties, filled
            // through CopyValuesTo, instead of sharing the source's.
            return new GuideProperties(this);
        }

        /// <exclude/>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(@"lineProps", this.lineProps);
        }

        /// <exclude/>
        private void CopyTo(GuideProperties dest)
        {
            dest.guideType = this.guideType;
            dest.lineType = this.lineType;
            this.lineProps.CopyValuesTo(dest.lineProps);
            dest.angle = this.angle;
        }

    }

    /// <summary>
    /// Dialog page for GuideProperties; its controls are created and laid out from resources in
    /// InitializeComponent.
    /// </summary>
    public class GuidePropertyPage : CyUserDialogPage
    {

        private System.Windows.Forms.Label lblLineProps;

        private System.Windows.Forms.Label lblAngle;

        private NumericEditor editLineAngle;

        private LinePropertiesPreview previewLineProps;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null ;	

        /// <exclude/>
        public GuidePropertyPage()
        {
            InitializeComponent();
        }

        /// <exclude/>
        protected override void Dispose( bool disposing )
        {
            if( disposing && components != null )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        /// <exclude/>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            // If Data is not a GuideProperties, the page stays as laid out and the base
            // initialisation is skipped.
            GuideProperties props = this.Data as GuideProperties;

            if (props == null)
                return;

            // The angle label and editor appear only for Angular guides, the only mode that uses
            // Angle.
            bool visible = (props.LineType == GuideLineType.Angular);

            this.lblAngle.Visible = visible;
            this.editLineAngle.Visible = visible;

            this.previewLineProps.LineProperties = props.LineProps;

            base.OnInitDialogPage(sender, e);
        }

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // updatingDialogData blocks re-entry while values are being moved between the controls
            // and the data.
            if (this.updatingDialogData)
                return UpdateDialogDataResult.NoOperation;

            GuideProperties dlgData = this.Data as GuideProperties;

            if (dlgData == null)
                return UpdateDialogDataResult.DataInvalid;

            this.updatingDialogData = true;

            UpdateDialogDataResult result;

            // true copies from the controls into the data; false copies from the data into the
            // controls.
            if (updateDialogData)
            {

                // The preview's LineProperties object itself is assigned to the data, not copied
                // into it.
                dlgData.LineProps = this.previewLineProps.LineProperties;
                dlgData.Angle = this.editLineAngle.Value;
                result = UpdateDialogDataResult.DataValidated;

            }
            else
            {

                this.previewLineProps.LineProperties = dlgData.LineProps;
                this.editLineAngle.Value = dlgData.Angle;
                result = UpdateDialogDataResult.DialogUpdated;

            }

            this.updatingDialogData = false;

            return result;
        }

        #region Component Designer generated code
        /// <exclude/>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GuidePropertyPage));
			this.lblLineProps = new System.Windows.Forms.Label();
			this.lblAngle = new System.Windows.Forms.Label();
            this.editLineAngle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.previewLineProps = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            ((System.ComponentModel.ISupportInitialize)(this.editLineAngle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // lblLineProps
            // 
            resources.ApplyResources(this.lblLineProps, "lblLineProps");
            this.lblLineProps.Name = "lblLineProps";
            // 
            // lblAngle
            // 
            resources.ApplyResources(this.lblAngle, "lblAngle");
            this.lblAngle.Name = "lblAngle";
            // 
            // editLineAngle
            // 
            this.editLineAngle.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.editLineAngle, "editLineAngle");
            this.editLineAngle.Name = "editLineAngle";
            this.editLineAngle.UseWaitCursor = false;
            this.editLineAngle.Value = 1D;
            this.editLineAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            this.editLineAngle.ValueChanged += new System.EventHandler(this.OnNonVisualParamChanged);
            // 
            // previewLineProps
            // 
            this.previewLineProps.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.previewLineProps, "previewLineProps");
            this.previewLineProps.Name = "previewLineProps";
            this.previewLineProps.TabStop = false;
            // 
            // GuidePropertyPage
            // 
            this.Controls.Add(this.previewLineProps);
            this.Controls.Add(this.editLineAngle);
            this.Controls.Add(this.lblAngle);
            this.Controls.Add(this.lblLineProps);
            this.Name = "GuidePropertyPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.editLineAngle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion


        /// <summary>
        /// ValueChanged handler of editLineAngle, wired in InitializeComponent; it forwards angle
        /// edits to the base page handler.
        /// </summary>
        private void OnNonVisualParamChanged(object sender, System.EventArgs e)
        {
            base.OnNonVisualParamChanged(sender, e);
        }

    }
}
