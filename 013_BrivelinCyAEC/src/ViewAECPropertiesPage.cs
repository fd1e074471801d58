/*
 * Edits roof and stair plan-display settings held in a ViewAECProperties object. OnInitDialogPage
 * hands the data's line and fill property objects to the preview controls, and UpdateDialogData
 * copies checkbox and numeric values one way or the other, guarded by the updatingDialogData flag.
 * Every checkbox, editor and preview change goes through one of two handlers to
 * OnDialogPageChanged. After each load or save, UpdateEnabled sets which roof controls can be
 * edited, based on the checkbox states. Stair controls have no checkbox and UpdateEnabled does not
 * touch them.
 */
using System;
using Brivelin.CyGUI.Base;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyAEC {
    /// <summary>
    /// Settings page for roof and stair display in plan views. Line and fill previews are bound
    /// once in OnInitDialogPage, while checkboxes and numeric editors are copied to or from the
    /// data object in UpdateDialogData.
    /// </summary>
    public class ViewAECPropertiesPage : Brivelin.CyGUI.Base.CyUserDialogPage {
        /// <summary>
        /// Governs four controls in UpdateEnabled: the pitch-line label and preview, and the
        /// distance label and editor.
        /// </summary>
        private System.Windows.Forms.CheckBox roofPitchLinesCheckBox;
        private Brivelin.CyGUI.Drawing.FillPropertiesPreview roofSurfaceFillPreview;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview roofSurfaceLinePreview;
        private System.Windows.Forms.TabPage roofTabPage;
        private System.Windows.Forms.TabControl tabControl;
        /// <summary>
        /// Its Value is stored in data.RoofPitchLineDistance, and it is still saved while the
        /// editor is disabled because pitch lines are off.
        /// </summary>
        private NumericEditor roofPitchLineDistanceEditor;
        private System.Windows.Forms.Label roofPitchLineDistanceLabel;
        private System.Windows.Forms.Label roofSurfaceFillLabel;
        private System.Windows.Forms.Label roofSurfaceLineLabel;
        private System.Windows.Forms.Label roofPitchLineLabel;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview roofPitchLinePreview;
        private Infragistics.Win.Misc.UltraGroupBox roofGroupBox;
        private Infragistics.Win.Misc.UltraGroupBox roofSurfaceGroupBox;
        private System.Windows.Forms.CheckBox wallsUnderRoofCheckBox;
        /// <summary>
        /// Switches only the cut-height label and editor in UpdateEnabled.
        /// </summary>
        private System.Windows.Forms.CheckBox roofsCutCheckBox;
        private System.Windows.Forms.Label roofsCutHeightLabel;
        private NumericEditor roofsCutHeightEditor;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview wallsUnderRoofLinePreview;
        private System.Windows.Forms.Label wallsUnderRoofLineLabel;
        private System.Windows.Forms.Label roofIsobaricHeight2Label;
        private NumericEditor roofIsobaricHeight2Editor;
        /// <summary>
        /// Bound to data.RoofIsobaricLineProps2; its height value comes from
        /// roofIsobaricHeight2Editor.
        /// </summary>
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview roofIsobaricLine2Preview;
        private System.Windows.Forms.Label roofIsobaricLine2Label;
        private System.Windows.Forms.Label roofIsobaricHeight1Label;
        private NumericEditor roofIsobaricHeight1Editor;
        private System.Windows.Forms.CheckBox roofIsobaricCheckBox;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview roofIsobaricLine1Preview;
        private System.Windows.Forms.Label roofIsobaricLine1Label;
        private Brivelin.CyGUI.Drawing.FillPropertiesPreview wallsUnderRoofFillPreview;
        private System.Windows.Forms.Label wallsUnderRoofFillLabel;
        /// <summary>
        /// Its Checked value goes to RoofEdgesAboutCutDraw, while the matching preview takes its
        /// style from RoofEdgesAboutCutLineProps in OnInitDialogPage.
        /// </summary>
        private System.Windows.Forms.CheckBox roofEdgesAboutCutCheckBox;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview roofEdgesAboutCutLinePreview;
        private System.Windows.Forms.Label roofEdgesAboutCutLineLabel;

        /// <summary>
        /// Holds the three stair group boxes, whose controls are never switched by a checkbox.
        /// </summary>
        private System.Windows.Forms.TabPage stairTabPage;
        private Infragistics.Win.Misc.UltraGroupBox stairEdgesGroupBox;
        private System.Windows.Forms.Label stairVisibleEdgesLabel;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview stairVisibleEdgesLinePreview;
        private System.Windows.Forms.Label unusedLabel1;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview unusedLinePreview1;
        private Brivelin.CyGUI.Drawing.FillPropertiesPreview unusedFillPreview1;
        private System.Windows.Forms.Label unusedLabel2;
        private System.Windows.Forms.Label unusedLabel3;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview unusedLinePreview2;
        private Brivelin.CyGUI.Drawing.FillPropertiesPreview unusedFillPreview2;
        private System.Windows.Forms.Label unusedLabel4;
        private System.Windows.Forms.Label stairInvisibleEdgesLabel;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview stairInvisibleEdgesLinePreview;
        private Infragistics.Win.Misc.UltraGroupBox stairCutGroupBox;
        private NumericEditor stairCutDistanceEditor;
        private System.Windows.Forms.Label stairCutDistanceLabel;
        private Infragistics.Win.Misc.UltraGroupBox stairWalkingLineGroupBox;
        private System.Windows.Forms.Label stairWalkingLineLabel;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview stairWalkingLineLinePreview;
        /// <summary>
        /// The only editor of Angle type; its Value is stored in data.StairCutAngle.
        /// </summary>
        private NumericEditor stairCutAngleEditor;
        private System.Windows.Forms.Label stairCutAngleLabel;
        private NumericEditor stairCutHeightEditor;
        private System.Windows.Forms.Label stairCutHeightLabel;
        private NumericEditor stairArrowLengthEditor;
        private System.Windows.Forms.Label stairArrowLengthLabel;
        private NumericEditor stairArrowWidthEditor;
        private System.Windows.Forms.Label stairArrowWidthLabel;
        private Brivelin.CyGUI.Drawing.FillPropertiesPreview stairArrowFillPreview;
        private System.Windows.Forms.Label stairArrowFillLabel;
        /// <summary>
        /// InitializeComponent does not assign this container, so the null check in Dispose is
        /// needed.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// With disposing false, only the base cleanup runs, so components is released only on an
        /// explicit Dispose.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e) {
            // The previews are given the property objects held by the data. They are not set again
            // in UpdateDialogData, so edits made in a preview reach the data only through those
            // shared objects.
            ViewAECProperties data = this.Data as ViewAECProperties;
            // With no ViewAECProperties data, the previews keep their designer defaults, and fill
            // previews start with null properties.
            if (data != null) {
                // The roof surface line and fill previews depend on no checkbox, so UpdateEnabled
                // leaves them enabled.
                this.roofSurfaceLinePreview.LineProperties = data.RoofSurfaceLineProps;
                this.roofSurfaceFillPreview.FillProperties = data.RoofSurfaceFillProps;
                this.roofPitchLinePreview.LineProperties = data.RoofPitchLineProps;
                this.roofEdgesAboutCutLinePreview.LineProperties = data.RoofEdgesAboutCutLineProps;
                this.wallsUnderRoofLinePreview.LineProperties = data.WallsUnderRoofLineProps;
                this.wallsUnderRoofFillPreview.FillProperties = data.WallsUnderRoofFillProps;
                this.roofIsobaricLine1Preview.LineProperties = data.RoofIsobaricLineProps1;
                this.roofIsobaricLine2Preview.LineProperties = data.RoofIsobaricLineProps2;

                // All four stair previews are bound here, and UpdateEnabled neither enables nor
                // disables any of them.
                this.stairVisibleEdgesLinePreview.LineProperties = data.StairVisibleEdgesLineProps;
                this.stairInvisibleEdgesLinePreview.LineProperties = data.StairInvisibleEdgesLineProps;
                this.stairWalkingLineLinePreview.LineProperties = data.StairWalkinglineVisibleLineProps;
                this.stairArrowFillPreview.FillProperties = data.StairArrowFillProps;
            }
            // The base call comes after the previews are bound, so whatever it starts sees the
            // real properties rather than the designer defaults.
            base.OnInitDialogPage(sender, e);
        }

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData) {
            // Writing control values raises CheckedChanged and ValueChanged, which call
            // OnDialogPageChanged and can lead back here. This flag stops that re-entry, so a
            // reload cannot copy half-updated controls back into the data.
            if (this.updatingDialogData) {
                // A nested call reports Unchanged, so only the outer call's result reflects the
                // update.
                return UpdateDialogDataResult.Unchanged;
            }
            ViewAECProperties data = this.Data as ViewAECProperties;
            // The page works only with a ViewAECProperties object. Any other data type, or null,
            // is reported as an error and leaves both the controls and the data untouched.
            if (data == null) {
                return UpdateDialogDataResult.ErrorDataObject;
            }
            // The flag must be set before the first control is read or written, and it is cleared
            // only after UpdateEnabled. If anything throws in between, the flag stays set and
            // later calls return Unchanged.
            this.updatingDialogData = true;
            // Assigned in exactly one branch below, and it tells the caller which side was
            // changed.
            UpdateDialogDataResult result;
            // True copies the controls into the data, false loads the data into the controls. Each
            // field must appear in both branches, otherwise it either never saves or never shows.
            if (updateDialogData) {
                // Editors are read even when UpdateEnabled has disabled them. For example, a
                // distance entered while pitch lines were on is still saved after the box is
                // cleared.
                data.WithLinesInRoofPitch = this.roofPitchLinesCheckBox.Checked;
                data.RoofPitchLineDistance = this.roofPitchLineDistanceEditor.Value;
                data.RoofsCutDraw = this.roofsCutCheckBox.Checked;
                data.RoofsCutHeight = this.roofsCutHeightEditor.Value;
                data.RoofEdgesAboutCutDraw = this.roofEdgesAboutCutCheckBox.Checked;
                data.WallsUnderRoofDraw = this.wallsUnderRoofCheckBox.Checked;
                data.RoofIsobaricDraw = this.roofIsobaricCheckBox.Checked;
                data.RoofIsobaricHeight1 = this.roofIsobaricHeight1Editor.Value;
                data.RoofIsobaricHeight2 = this.roofIsobaricHeight2Editor.Value;

                // Stair values have no checkbox gate, so each of the five editors writes its value
                // on every save.
                data.StairCutDistance = this.stairCutDistanceEditor.Value;
                data.StairCutHeight = this.stairCutHeightEditor.Value;
                data.StairCutAngle = this.stairCutAngleEditor.Value;
                data.StairArrowWidth = this.stairArrowWidthEditor.Value;
                data.StairArrowLength = this.stairArrowLengthEditor.Value;

                // ObjectChanged is returned on every save, whether or not any value differs from
                // before.
                result = UpdateDialogDataResult.ObjectChanged;
            } else {
                // Enabled states stay as they were while these writes run. A checkbox set to false
                // here leaves its editors enabled until UpdateEnabled runs below.
                this.roofPitchLinesCheckBox.Checked = data.WithLinesInRoofPitch;
                this.roofPitchLineDistanceEditor.Value = data.RoofPitchLineDistance;
                this.roofsCutCheckBox.Checked = data.RoofsCutDraw;
                this.roofsCutHeightEditor.Value = data.RoofsCutHeight;
                this.roofEdgesAboutCutCheckBox.Checked = data.RoofEdgesAboutCutDraw;
                this.wallsUnderRoofCheckBox.Checked = data.WallsUnderRoofDraw;
                this.roofIsobaricCheckBox.Checked = data.RoofIsobaricDraw;
                this.roofIsobaricHeight1Editor.Value = data.RoofIsobaricHeight1;
                this.roofIsobaricHeight2Editor.Value = data.RoofIsobaricHeight2;

                this.stairCutDistanceEditor.Value = data.StairCutDistance;
                this.stairCutHeightEditor.Value = data.StairCutHeight;
                this.stairCutAngleEditor.Value = data.StairCutAngle;
                this.stairArrowWidthEditor.Value = data.StairArrowWidth;
                this.stairArrowLengthEditor.Value = data.StairArrowLength;

                // DialogChanged is returned on every load, even when the controls already held
                // these values.
                result = UpdateDialogDataResult.DialogChanged;
            }
            // Enabled states follow the checkbox values just written or read, so this runs in both
            // directions.
            this.UpdateEnabled();
            this.updatingDialogData = false;
            return result;
        }

        /// <summary>
        /// Each preview edit marks the page as changed. The new line or fill values are not copied
        /// here.
        /// </summary>
        private void AnyPreview_PropertiesChanged(object sender, Brivelin.CyGUI.Drawing.PropertiesPreviewEventArgs e) {
            // The preview control and its event args are passed on unchanged.
            this.OnDialogPageChanged(sender, e);
        }

        /// <summary>
        /// This is shared by checkboxes and numeric editors, because both use an EventHandler
        /// signature. It fires for programmatic changes as well as user input, including the writes
        /// done while loading.
        /// </summary>
        private void AnyByUser_CheckedChanged(object sender, EventArgs e) {
            this.OnDialogPageChanged(sender, e);
        }

        /// <summary>
        /// Each label and its control follow the checkbox that switches their feature on. The
        /// pitch-line distance and style depend on the pitch-lines checkbox, the cut height on the
        /// roofs-cut checkbox, and both contour heights and lines on the contour checkbox.
        /// </summary>
        private void UpdateEnabled() {
            // UpdateEnabled is called only from UpdateDialogData, so a checkbox click changes
            // enabled states only once that method runs again.
            this.roofPitchLineLabel.Enabled = this.roofPitchLinesCheckBox.Checked;
            this.roofPitchLinePreview.Enabled = this.roofPitchLinesCheckBox.Checked;

            this.roofPitchLineDistanceLabel.Enabled = this.roofPitchLinesCheckBox.Checked;
            this.roofPitchLineDistanceEditor.Enabled = this.roofPitchLinesCheckBox.Checked;

            this.roofsCutHeightLabel.Enabled = this.roofsCutCheckBox.Checked;
            this.roofsCutHeightEditor.Enabled = this.roofsCutCheckBox.Checked;

            // The edges-about-cut label and preview follow their own checkbox and do not depend on
            // the roofs-cut checkbox.
            this.roofEdgesAboutCutLineLabel.Enabled = this.roofEdgesAboutCutCheckBox.Checked;
            this.roofEdgesAboutCutLinePreview.Enabled = this.roofEdgesAboutCutCheckBox.Checked;

            // The walls-under-roof checkbox, line and fill previews are always disabled, whatever
            // their values. The checkbox value is still saved and loaded above.
            this.wallsUnderRoofCheckBox.Enabled = false;
            this.wallsUnderRoofLineLabel.Enabled = false;
            this.wallsUnderRoofLinePreview.Enabled = false;
            this.wallsUnderRoofFillLabel.Enabled = false;
            this.wallsUnderRoofFillPreview.Enabled = false;

            this.roofIsobaricHeight1Label.Enabled = this.roofIsobaricCheckBox.Checked;
            this.roofIsobaricHeight1Editor.Enabled = this.roofIsobaricCheckBox.Checked;
            this.roofIsobaricLine1Label.Enabled = this.roofIsobaricCheckBox.Checked;
            this.roofIsobaricLine1Preview.Enabled = this.roofIsobaricCheckBox.Checked;
            this.roofIsobaricHeight2Label.Enabled = this.roofIsobaricCheckBox.Checked;
            this.roofIsobaricHeight2Editor.Enabled = this.roofIsobaricCheckBox.Checked;
            this.roofIsobaricLine2Label.Enabled = this.roofIsobaricCheckBox.Checked;
            this.roofIsobaricLine2Preview.Enabled = this.roofIsobaricCheckBox.Checked;
        }

        /// <summary>
        /// All distance editors allow -10000 to 10000 and start at 1. The stair cut angle allows
        /// -360 to 360, so one full turn either way. These limits bound what UpdateDialogData can
        /// store.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewAECPropertiesPage));
            this.roofPitchLinesCheckBox = new System.Windows.Forms.CheckBox();
            this.roofSurfaceFillPreview = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
            this.roofSurfaceLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.roofTabPage = new System.Windows.Forms.TabPage();
            this.roofGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.roofEdgesAboutCutCheckBox = new System.Windows.Forms.CheckBox();
            this.roofEdgesAboutCutLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.roofEdgesAboutCutLineLabel = new System.Windows.Forms.Label();
            this.roofIsobaricHeight2Label = new System.Windows.Forms.Label();
            this.roofIsobaricHeight2Editor = new NumericEditor();
            this.roofIsobaricLine2Preview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.roofIsobaricLine2Label = new System.Windows.Forms.Label();
            this.roofIsobaricHeight1Label = new System.Windows.Forms.Label();
            this.roofIsobaricHeight1Editor = new NumericEditor();
            this.roofIsobaricCheckBox = new System.Windows.Forms.CheckBox();
            this.roofIsobaricLine1Preview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.roofIsobaricLine1Label = new System.Windows.Forms.Label();
            this.wallsUnderRoofFillPreview = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
            this.wallsUnderRoofFillLabel = new System.Windows.Forms.Label();
            this.wallsUnderRoofCheckBox = new System.Windows.Forms.CheckBox();
            this.roofsCutCheckBox = new System.Windows.Forms.CheckBox();
            this.roofsCutHeightLabel = new System.Windows.Forms.Label();
            this.roofsCutHeightEditor = new NumericEditor();
            this.wallsUnderRoofLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.wallsUnderRoofLineLabel = new System.Windows.Forms.Label();
            this.roofPitchLineDistanceLabel = new System.Windows.Forms.Label();
            this.roofPitchLineDistanceEditor = new NumericEditor();
            this.roofPitchLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.roofPitchLineLabel = new System.Windows.Forms.Label();
            this.roofSurfaceGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.roofSurfaceLineLabel = new System.Windows.Forms.Label();
            this.roofSurfaceFillLabel = new System.Windows.Forms.Label();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.stairTabPage = new System.Windows.Forms.TabPage();
            this.stairWalkingLineGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.stairArrowFillPreview = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
            this.stairArrowFillLabel = new System.Windows.Forms.Label();
            this.stairArrowLengthEditor = new NumericEditor();
            this.stairArrowLengthLabel = new System.Windows.Forms.Label();
            this.stairArrowWidthEditor = new NumericEditor();
            this.stairArrowWidthLabel = new System.Windows.Forms.Label();
            this.stairWalkingLineLabel = new System.Windows.Forms.Label();
            this.stairWalkingLineLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.stairCutGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.stairCutAngleEditor = new NumericEditor();
            this.stairCutAngleLabel = new System.Windows.Forms.Label();
            this.stairCutHeightEditor = new NumericEditor();
            this.stairCutHeightLabel = new System.Windows.Forms.Label();
            this.stairCutDistanceEditor = new NumericEditor();
            this.stairCutDistanceLabel = new System.Windows.Forms.Label();
            this.stairEdgesGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.stairInvisibleEdgesLabel = new System.Windows.Forms.Label();
            this.stairInvisibleEdgesLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.stairVisibleEdgesLabel = new System.Windows.Forms.Label();
            this.stairVisibleEdgesLinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.unusedLabel1 = new System.Windows.Forms.Label();
            this.unusedLinePreview1 = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.unusedFillPreview1 = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
            this.unusedLabel2 = new System.Windows.Forms.Label();
            this.unusedLabel3 = new System.Windows.Forms.Label();
            this.unusedLinePreview2 = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.unusedFillPreview2 = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
            this.unusedLabel4 = new System.Windows.Forms.Label();
            this.roofTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.roofGroupBox)).BeginInit();
            this.roofGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.roofIsobaricHeight2Editor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofIsobaricHeight1Editor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofsCutHeightEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofPitchLineDistanceEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofSurfaceGroupBox)).BeginInit();
            this.roofSurfaceGroupBox.SuspendLayout();
            this.tabControl.SuspendLayout();
            this.stairTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.stairWalkingLineGroupBox)).BeginInit();
            this.stairWalkingLineGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.stairArrowLengthEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairArrowWidthEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairCutGroupBox)).BeginInit();
            this.stairCutGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.stairCutAngleEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairCutHeightEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairCutDistanceEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairEdgesGroupBox)).BeginInit();
            this.stairEdgesGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // L
            // 
            resources.ApplyResources(this.roofPitchLinesCheckBox, "L");
            this.roofPitchLinesCheckBox.Name = "L";
            this.roofPitchLinesCheckBox.CheckedChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bb
            // 
            this.roofSurfaceFillPreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.roofSurfaceFillPreview.Cursor = System.Windows.Forms.Cursors.Hand;
            this.roofSurfaceFillPreview.FillProperties = null;
            resources.ApplyResources(this.roofSurfaceFillPreview, "bb");
            this.roofSurfaceFillPreview.Name = "bb";
            this.roofSurfaceFillPreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // bc
            // 
            this.roofSurfaceLinePreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.roofSurfaceLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.roofSurfaceLinePreview, "bc");
            this.roofSurfaceLinePreview.Name = "bc";
            this.roofSurfaceLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // bd
            // 
            this.roofTabPage.Controls.Add(this.roofGroupBox);
            this.roofTabPage.Controls.Add(this.roofSurfaceGroupBox);
            resources.ApplyResources(this.roofTabPage, "bd");
            this.roofTabPage.Name = "bd";
            this.roofTabPage.UseVisualStyleBackColor = true;
            // 
            // bi
            // 
            this.roofGroupBox.Controls.Add(this.roofEdgesAboutCutCheckBox);
            this.roofGroupBox.Controls.Add(this.roofEdgesAboutCutLinePreview);
            this.roofGroupBox.Controls.Add(this.roofEdgesAboutCutLineLabel);
            this.roofGroupBox.Controls.Add(this.roofIsobaricHeight2Label);
            this.roofGroupBox.Controls.Add(this.roofIsobaricHeight2Editor);
            this.roofGroupBox.Controls.Add(this.roofIsobaricLine2Preview);
            this.roofGroupBox.Controls.Add(this.roofIsobaricLine2Label);
            this.roofGroupBox.Controls.Add(this.roofIsobaricHeight1Label);
            this.roofGroupBox.Controls.Add(this.roofIsobaricHeight1Editor);
            this.roofGroupBox.Controls.Add(this.roofIsobaricCheckBox);
            this.roofGroupBox.Controls.Add(this.roofIsobaricLine1Preview);
            this.roofGroupBox.Controls.Add(this.roofIsobaricLine1Label);
            this.roofGroupBox.Controls.Add(this.wallsUnderRoofFillPreview);
            this.roofGroupBox.Controls.Add(this.wallsUnderRoofFillLabel);
            this.roofGroupBox.Controls.Add(this.wallsUnderRoofCheckBox);
            this.roofGroupBox.Controls.Add(this.roofsCutCheckBox);
            this.roofGroupBox.Controls.Add(this.roofsCutHeightLabel);
            this.roofGroupBox.Controls.Add(this.roofsCutHeightEditor);
            this.roofGroupBox.Controls.Add(this.wallsUnderRoofLinePreview);
            this.roofGroupBox.Controls.Add(this.wallsUnderRoofLineLabel);
            this.roofGroupBox.Controls.Add(this.roofPitchLinesCheckBox);
            this.roofGroupBox.Controls.Add(this.roofPitchLineDistanceLabel);
            this.roofGroupBox.Controls.Add(this.roofPitchLineDistanceEditor);
            this.roofGroupBox.Controls.Add(this.roofPitchLinePreview);
            this.roofGroupBox.Controls.Add(this.roofPitchLineLabel);
            resources.ApplyResources(this.roofGroupBox, "bi");
            this.roofGroupBox.Name = "bi";
            // 
            // bw
            // 
            resources.ApplyResources(this.roofEdgesAboutCutCheckBox, "bw");
            this.roofEdgesAboutCutCheckBox.Name = "bw";
            this.roofEdgesAboutCutCheckBox.CheckedChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bx
            // 
            this.roofEdgesAboutCutLinePreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.roofEdgesAboutCutLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.roofEdgesAboutCutLinePreview, "bx");
            this.roofEdgesAboutCutLinePreview.Name = "bx";
            this.roofEdgesAboutCutLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // ZL
            // 
            resources.ApplyResources(this.roofEdgesAboutCutLineLabel, "ZL");
            this.roofEdgesAboutCutLineLabel.Name = "ZL";
            // 
            // bo
            // 
            resources.ApplyResources(this.roofIsobaricHeight2Label, "bo");
            this.roofIsobaricHeight2Label.Name = "bo";
            // 
            // bp
            // 
            this.roofIsobaricHeight2Editor.BackColor = System.Drawing.Color.Transparent;
            this.roofIsobaricHeight2Editor.LabelWidth = 26;
            resources.ApplyResources(this.roofIsobaricHeight2Editor, "bp");
            this.roofIsobaricHeight2Editor.MaxValue = 10000D;
            this.roofIsobaricHeight2Editor.MinValue = -10000D;
            this.roofIsobaricHeight2Editor.Name = "bp";
            this.roofIsobaricHeight2Editor.Value = 1D;
            this.roofIsobaricHeight2Editor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.roofIsobaricHeight2Editor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bq
            // 
            this.roofIsobaricLine2Preview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.roofIsobaricLine2Preview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.roofIsobaricLine2Preview, "bq");
            this.roofIsobaricLine2Preview.Name = "bq";
            this.roofIsobaricLine2Preview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // br
            // 
            resources.ApplyResources(this.roofIsobaricLine2Label, "br");
            this.roofIsobaricLine2Label.Name = "br";
            // 
            // O
            // 
            resources.ApplyResources(this.roofIsobaricHeight1Label, "O");
            this.roofIsobaricHeight1Label.Name = "O";
            // 
            // bs
            // 
            this.roofIsobaricHeight1Editor.BackColor = System.Drawing.Color.Transparent;
            this.roofIsobaricHeight1Editor.LabelWidth = 26;
            resources.ApplyResources(this.roofIsobaricHeight1Editor, "bs");
            this.roofIsobaricHeight1Editor.MaxValue = 10000D;
            this.roofIsobaricHeight1Editor.MinValue = -10000D;
            this.roofIsobaricHeight1Editor.Name = "bs";
            this.roofIsobaricHeight1Editor.Value = 1D;
            this.roofIsobaricHeight1Editor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.roofIsobaricHeight1Editor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bt
            // 
            resources.ApplyResources(this.roofIsobaricCheckBox, "bt");
            this.roofIsobaricCheckBox.Name = "bt";
            this.roofIsobaricCheckBox.CheckedChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bu
            // 
            this.roofIsobaricLine1Preview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.roofIsobaricLine1Preview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.roofIsobaricLine1Preview, "bu");
            this.roofIsobaricLine1Preview.Name = "bu";
            this.roofIsobaricLine1Preview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // V
            // 
            resources.ApplyResources(this.roofIsobaricLine1Label, "V");
            this.roofIsobaricLine1Label.Name = "V";
            // 
            // bv
            // 
            this.wallsUnderRoofFillPreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.wallsUnderRoofFillPreview.Cursor = System.Windows.Forms.Cursors.Hand;
            this.wallsUnderRoofFillPreview.FillProperties = null;
            resources.ApplyResources(this.wallsUnderRoofFillPreview, "bv");
            this.wallsUnderRoofFillPreview.Name = "bv";
            this.wallsUnderRoofFillPreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // F
            // 
            resources.ApplyResources(this.wallsUnderRoofFillLabel, "F");
            this.wallsUnderRoofFillLabel.Name = "F";
            // 
            // bk
            // 
            resources.ApplyResources(this.wallsUnderRoofCheckBox, "bk");
            this.wallsUnderRoofCheckBox.Name = "bk";
            this.wallsUnderRoofCheckBox.CheckedChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bl
            // 
            resources.ApplyResources(this.roofsCutCheckBox, "bl");
            this.roofsCutCheckBox.Name = "bl";
            this.roofsCutCheckBox.CheckedChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // H
            // 
            resources.ApplyResources(this.roofsCutHeightLabel, "H");
            this.roofsCutHeightLabel.Name = "H";
            // 
            // bm
            // 
            this.roofsCutHeightEditor.BackColor = System.Drawing.Color.Transparent;
            this.roofsCutHeightEditor.LabelWidth = 26;
            resources.ApplyResources(this.roofsCutHeightEditor, "bm");
            this.roofsCutHeightEditor.MaxValue = 10000D;
            this.roofsCutHeightEditor.MinValue = -10000D;
            this.roofsCutHeightEditor.Name = "bm";
            this.roofsCutHeightEditor.Value = 1D;
            this.roofsCutHeightEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.roofsCutHeightEditor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bn
            // 
            this.wallsUnderRoofLinePreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.wallsUnderRoofLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.wallsUnderRoofLinePreview, "bn");
            this.wallsUnderRoofLinePreview.Name = "bn";
            this.wallsUnderRoofLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // U
            // 
            resources.ApplyResources(this.wallsUnderRoofLineLabel, "U");
            this.wallsUnderRoofLineLabel.Name = "U";
            // 
            // bg
            // 
            resources.ApplyResources(this.roofPitchLineDistanceLabel, "bg");
            this.roofPitchLineDistanceLabel.Name = "bg";
            // 
            // bf
            // 
            this.roofPitchLineDistanceEditor.BackColor = System.Drawing.Color.Transparent;
            this.roofPitchLineDistanceEditor.LabelWidth = 26;
            resources.ApplyResources(this.roofPitchLineDistanceEditor, "bf");
            this.roofPitchLineDistanceEditor.MaxValue = 10000D;
            this.roofPitchLineDistanceEditor.MinValue = -10000D;
            this.roofPitchLineDistanceEditor.Name = "bf";
            this.roofPitchLineDistanceEditor.Value = 1D;
            this.roofPitchLineDistanceEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.roofPitchLineDistanceEditor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // bh
            // 
            this.roofPitchLinePreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.roofPitchLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.roofPitchLinePreview, "bh");
            this.roofPitchLinePreview.Name = "bh";
            this.roofPitchLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // T
            // 
            resources.ApplyResources(this.roofPitchLineLabel, "T");
            this.roofPitchLineLabel.Name = "T";
            // 
            // bj
            // 
            this.roofSurfaceGroupBox.Controls.Add(this.roofSurfaceLineLabel);
            this.roofSurfaceGroupBox.Controls.Add(this.roofSurfaceLinePreview);
            this.roofSurfaceGroupBox.Controls.Add(this.roofSurfaceFillPreview);
            this.roofSurfaceGroupBox.Controls.Add(this.roofSurfaceFillLabel);
            resources.ApplyResources(this.roofSurfaceGroupBox, "bj");
            this.roofSurfaceGroupBox.Name = "bj";
            // 
            // P
            // 
            resources.ApplyResources(this.roofSurfaceLineLabel, "P");
            this.roofSurfaceLineLabel.Name = "P";
            // 
            // M
            // 
            resources.ApplyResources(this.roofSurfaceFillLabel, "M");
            this.roofSurfaceFillLabel.Name = "M";
            // 
            // be
            // 
            this.tabControl.Controls.Add(this.roofTabPage);
            this.tabControl.Controls.Add(this.stairTabPage);
            resources.ApplyResources(this.tabControl, "be");
            this.tabControl.Name = "be";
            this.tabControl.SelectedIndex = 0;
            // 
            // bz
            // 
            this.stairTabPage.Controls.Add(this.stairWalkingLineGroupBox);
            this.stairTabPage.Controls.Add(this.stairCutGroupBox);
            this.stairTabPage.Controls.Add(this.stairEdgesGroupBox);
            resources.ApplyResources(this.stairTabPage, "bz");
            this.stairTabPage.Name = "bz";
            this.stairTabPage.UseVisualStyleBackColor = true;
            // 
            // cj
            // 
            this.stairWalkingLineGroupBox.Controls.Add(this.stairArrowFillPreview);
            this.stairWalkingLineGroupBox.Controls.Add(this.stairArrowFillLabel);
            this.stairWalkingLineGroupBox.Controls.Add(this.stairArrowLengthEditor);
            this.stairWalkingLineGroupBox.Controls.Add(this.stairArrowLengthLabel);
            this.stairWalkingLineGroupBox.Controls.Add(this.stairArrowWidthEditor);
            this.stairWalkingLineGroupBox.Controls.Add(this.stairArrowWidthLabel);
            this.stairWalkingLineGroupBox.Controls.Add(this.stairWalkingLineLabel);
            this.stairWalkingLineGroupBox.Controls.Add(this.stairWalkingLineLinePreview);
            resources.ApplyResources(this.stairWalkingLineGroupBox, "cj");
            this.stairWalkingLineGroupBox.Name = "cj";
            // 
            // cp
            // 
            this.stairArrowFillPreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.stairArrowFillPreview.Cursor = System.Windows.Forms.Cursors.Hand;
            this.stairArrowFillPreview.FillProperties = null;
            resources.ApplyResources(this.stairArrowFillPreview, "cp");
            this.stairArrowFillPreview.Name = "cp";
            this.stairArrowFillPreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // KL
            // 
            resources.ApplyResources(this.stairArrowFillLabel, "KL");
            this.stairArrowFillLabel.Name = "KL";
            // 
            // cn
            // 
            this.stairArrowLengthEditor.BackColor = System.Drawing.Color.Transparent;
            this.stairArrowLengthEditor.LabelWidth = 26;
            resources.ApplyResources(this.stairArrowLengthEditor, "cn");
            this.stairArrowLengthEditor.MaxValue = 10000D;
            this.stairArrowLengthEditor.MinValue = -10000D;
            this.stairArrowLengthEditor.Name = "cn";
            this.stairArrowLengthEditor.Value = 1D;
            this.stairArrowLengthEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.stairArrowLengthEditor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // DL
            // 
            resources.ApplyResources(this.stairArrowLengthLabel, "DL");
            this.stairArrowLengthLabel.Name = "DL";
            // 
            // co
            // 
            this.stairArrowWidthEditor.BackColor = System.Drawing.Color.Transparent;
            this.stairArrowWidthEditor.LabelWidth = 26;
            resources.ApplyResources(this.stairArrowWidthEditor, "co");
            this.stairArrowWidthEditor.MaxValue = 10000D;
            this.stairArrowWidthEditor.MinValue = -10000D;
            this.stairArrowWidthEditor.Name = "co";
            this.stairArrowWidthEditor.Value = 1D;
            this.stairArrowWidthEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.stairArrowWidthEditor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // WL
            // 
            resources.ApplyResources(this.stairArrowWidthLabel, "WL");
            this.stairArrowWidthLabel.Name = "WL";
            // 
            // HL
            // 
            resources.ApplyResources(this.stairWalkingLineLabel, "HL");
            this.stairWalkingLineLabel.Name = "HL";
            // 
            // ck
            // 
            this.stairWalkingLineLinePreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.stairWalkingLineLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.stairWalkingLineLinePreview, "ck");
            this.stairWalkingLineLinePreview.Name = "ck";
            this.stairWalkingLineLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // ch
            // 
            this.stairCutGroupBox.Controls.Add(this.stairCutAngleEditor);
            this.stairCutGroupBox.Controls.Add(this.stairCutAngleLabel);
            this.stairCutGroupBox.Controls.Add(this.stairCutHeightEditor);
            this.stairCutGroupBox.Controls.Add(this.stairCutHeightLabel);
            this.stairCutGroupBox.Controls.Add(this.stairCutDistanceEditor);
            this.stairCutGroupBox.Controls.Add(this.stairCutDistanceLabel);
            resources.ApplyResources(this.stairCutGroupBox, "ch");
            this.stairCutGroupBox.Name = "ch";
            // 
            // cl
            // 
            this.stairCutAngleEditor.BackColor = System.Drawing.Color.Transparent;
            this.stairCutAngleEditor.LabelWidth = 26;
            resources.ApplyResources(this.stairCutAngleEditor, "cl");
            this.stairCutAngleEditor.MaxValue = 360D;
            this.stairCutAngleEditor.MinValue = -360D;
            this.stairCutAngleEditor.Name = "cl";
            this.stairCutAngleEditor.Value = 1D;
            this.stairCutAngleEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            this.stairCutAngleEditor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // QL
            // 
            resources.ApplyResources(this.stairCutAngleLabel, "QL");
            this.stairCutAngleLabel.Name = "QL";
            // 
            // cm
            // 
            this.stairCutHeightEditor.BackColor = System.Drawing.Color.Transparent;
            this.stairCutHeightEditor.LabelWidth = 26;
            resources.ApplyResources(this.stairCutHeightEditor, "cm");
            this.stairCutHeightEditor.MaxValue = 10000D;
            this.stairCutHeightEditor.MinValue = -10000D;
            this.stairCutHeightEditor.Name = "cm";
            this.stairCutHeightEditor.Value = 1D;
            this.stairCutHeightEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.stairCutHeightEditor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // UL
            // 
            resources.ApplyResources(this.stairCutHeightLabel, "UL");
            this.stairCutHeightLabel.Name = "UL";
            // 
            // ci
            // 
            this.stairCutDistanceEditor.BackColor = System.Drawing.Color.Transparent;
            this.stairCutDistanceEditor.LabelWidth = 26;
            resources.ApplyResources(this.stairCutDistanceEditor, "ci");
            this.stairCutDistanceEditor.MaxValue = 10000D;
            this.stairCutDistanceEditor.MinValue = -10000D;
            this.stairCutDistanceEditor.Name = "ci";
            this.stairCutDistanceEditor.Value = 1D;
            this.stairCutDistanceEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Distance;
            this.stairCutDistanceEditor.ValueChanged += new System.EventHandler(this.AnyByUser_CheckedChanged);
            // 
            // AL
            // 
            resources.ApplyResources(this.stairCutDistanceLabel, "AL");
            this.stairCutDistanceLabel.Name = "AL";
            // 
            // ca
            // 
            this.stairEdgesGroupBox.Controls.Add(this.stairInvisibleEdgesLabel);
            this.stairEdgesGroupBox.Controls.Add(this.stairInvisibleEdgesLinePreview);
            this.stairEdgesGroupBox.Controls.Add(this.stairVisibleEdgesLabel);
            this.stairEdgesGroupBox.Controls.Add(this.stairVisibleEdgesLinePreview);
            resources.ApplyResources(this.stairEdgesGroupBox, "ca");
            this.stairEdgesGroupBox.Name = "ca";
            // 
            // TL
            // 
            resources.ApplyResources(this.stairInvisibleEdgesLabel, "TL");
            this.stairInvisibleEdgesLabel.Name = "TL";
            // 
            // cg
            // 
            this.stairInvisibleEdgesLinePreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.stairInvisibleEdgesLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.stairInvisibleEdgesLinePreview, "cg");
            this.stairInvisibleEdgesLinePreview.Name = "cg";
            this.stairInvisibleEdgesLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // LL
            // 
            resources.ApplyResources(this.stairVisibleEdgesLabel, "LL");
            this.stairVisibleEdgesLabel.Name = "LL";
            // 
            // cb
            // 
            this.stairVisibleEdgesLinePreview.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.stairVisibleEdgesLinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.stairVisibleEdgesLinePreview, "cb");
            this.stairVisibleEdgesLinePreview.Name = "cb";
            this.stairVisibleEdgesLinePreview.PropertiesChanged += new Brivelin.CyGUI.Drawing.PropertiesChangedEventHandler(this.AnyPreview_PropertiesChanged);
            // 
            // BL
            // 
            resources.ApplyResources(this.unusedLabel1, "BL");
            this.unusedLabel1.Name = "BL";
            // 
            // cc
            // 
            this.unusedLinePreview1.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.unusedLinePreview1.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.unusedLinePreview1, "cc");
            this.unusedLinePreview1.Name = "cc";
            // 
            // cd
            // 
            this.unusedFillPreview1.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.unusedFillPreview1.Cursor = System.Windows.Forms.Cursors.Hand;
            this.unusedFillPreview1.FillProperties = null;
            resources.ApplyResources(this.unusedFillPreview1, "cd");
            this.unusedFillPreview1.Name = "cd";
            // 
            // JL
            // 
            resources.ApplyResources(this.unusedLabel2, "JL");
            this.unusedLabel2.Name = "JL";
            // 
            // ML
            // 
            resources.ApplyResources(this.unusedLabel3, "ML");
            this.unusedLabel3.Name = "ML";
            // 
            // ce
            // 
            this.unusedLinePreview2.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.unusedLinePreview2.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.unusedLinePreview2, "ce");
            this.unusedLinePreview2.Name = "ce";
            // 
            // cf
            // 
            this.unusedFillPreview2.BorderStyle = System.Windows.Forms.Border3DStyle.Flat;
            this.unusedFillPreview2.Cursor = System.Windows.Forms.Cursors.Hand;
            this.unusedFillPreview2.FillProperties = null;
            resources.ApplyResources(this.unusedFillPreview2, "cf");
            this.unusedFillPreview2.Name = "cf";
            // 
            // PL
            // 
            resources.ApplyResources(this.unusedLabel4, "PL");
            this.unusedLabel4.Name = "PL";
            // 
            // ViewAECPropertiesPage
            // 
            this.Controls.Add(this.tabControl);
            this.Name = "CaltaRa.ViewAECPropertiesPage";
            resources.ApplyResources(this, "$this");
            this.roofTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.roofGroupBox)).EndInit();
            this.roofGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.roofIsobaricHeight2Editor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofIsobaricHeight1Editor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofsCutHeightEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofPitchLineDistanceEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.roofSurfaceGroupBox)).EndInit();
            this.roofSurfaceGroupBox.ResumeLayout(false);
            this.tabControl.ResumeLayout(false);
            this.stairTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.stairWalkingLineGroupBox)).EndInit();
            this.stairWalkingLineGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.stairArrowLengthEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairArrowWidthEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairCutGroupBox)).EndInit();
            this.stairCutGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.stairCutAngleEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairCutHeightEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairCutDistanceEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.stairEdgesGroupBox)).EndInit();
            this.stairEdgesGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }

    }

}
