/*
 * Moves the boundary legend's text sizes and column widths between a BoundaryLegend3DProperties
 * object and eight numeric editors on a dialog page. UpdateDialogData uses its flag to pick the
 * direction. It guards against re-entry with a shared flag, and once that flag is set it is
 * cleared on every exit path. InitializeComponent builds the editors and their header labels
 * inside two group boxes, and Dispose releases the component container.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PlugIns.PsiTherm3D.Utils;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.BoundaryLegend
{
    /// <summary>
    /// Dialog Page for Boundary Legend 3D
    /// </summary>
    public class BoundaryLegend3DPage : CyUserDialogPage
    {
        #region Windows specific code

        /// <summary>
        /// This method updates the dialog data
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // recursion check
                if (updatingDialogData)
                    return UpdateDialogDataResult.NoChange;

                // get data
                BoundaryLegend3DProperties boundaryLegend3DProperties = Data as BoundaryLegend3DProperties;
                // A Data object of another type, or null, ends the call with FatalError before the
                // re-entry flag is set, so the flag is never left raised by this exit.
                if (boundaryLegend3DProperties == null)
                    return UpdateDialogDataResult.FatalError;

                // Both branches below overwrite this value, so a pass that reaches them returns
                // DataToDialog or DataFromDialog, never NoChange.
                UpdateDialogDataResult result = UpdateDialogDataResult.NoChange;

                // set recursion flag
                updatingDialogData = true;

                //
                // set dialog with data values
                //
                if (updateDialogData == false)
                {
                    // A false flag means data to dialog: each of the eight properties is written
                    // into its editor, with TextSize feeding _gridTextSize. Height is not
                    // exchanged in either direction on this page.
                    _columnHeaderSize.Value = boundaryLegend3DProperties.ColumnHeaderSize;
                    _gridTextSize.Value = boundaryLegend3DProperties.TextSize;
                    _boundaryNameWidth.Value = boundaryLegend3DProperties.BoundaryNameWidth;
                    _heatResistanceWidth.Value = boundaryLegend3DProperties.HeatResistanceWidth;
                    _numberWidth.Value = boundaryLegend3DProperties.NumberWidth;
                    _heatFlowWidth.Value = boundaryLegend3DProperties.HeatFlowWidth;
                    _temperatureWidth.Value = boundaryLegend3DProperties.TemperatureWidth;
                    _areaWidth.Value = boundaryLegend3DProperties.AreaWidth;

                    result = UpdateDialogDataResult.DataToDialog;
                }
                //
                // set data with dialog values
                //
                else
                {
                    // A true flag means dialog to data: the same eight pairs run in reverse, so a
                    // value added to one branch must also be added to the other.
                    boundaryLegend3DProperties.ColumnHeaderSize = _columnHeaderSize.Value;
                    boundaryLegend3DProperties.TextSize = _gridTextSize.Value;
                    boundaryLegend3DProperties.BoundaryNameWidth = _boundaryNameWidth.Value;
                    boundaryLegend3DProperties.HeatResistanceWidth = _heatResistanceWidth.Value;
                    boundaryLegend3DProperties.NumberWidth = _numberWidth.Value;
                    boundaryLegend3DProperties.HeatFlowWidth = _heatFlowWidth.Value;
                    boundaryLegend3DProperties.TemperatureWidth = _temperatureWidth.Value;
                    boundaryLegend3DProperties.AreaWidth = _areaWidth.Value;

                    result = UpdateDialogDataResult.DataFromDialog;
                }

                // clear recursion flag
                updatingDialogData = false;

                return result;
            }
            catch (Exception ex)
            {
                // The flag is cleared here as well, so a failure does not block later calls. The
                // stack trace is logged and NoChange is returned, and any values assigned before
                // the failure stay assigned.
                updatingDialogData = false;
                Logging.Log(this, ex.StackTrace, LoggingType.LogException);
                return UpdateDialogDataResult.NoChange;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The container is disposed only on an explicit Dispose call, not from a finalizer,
            // and only if it was created.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Designer generated code

        /// <summary>
        /// This method is used in the constructor for initializing the control and its sub controls.
        /// You can edit visible controls and their properties with the visual designer.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(BoundaryLegend3DPage));
            var appearance = new Infragistics.Win.Appearance();
            var appearance16 = new Infragistics.Win.Appearance();
            var appearance6 = new Infragistics.Win.Appearance();
            var appearance7 = new Infragistics.Win.Appearance();
            var appearance8 = new Infragistics.Win.Appearance();
            var appearance31 = new Infragistics.Win.Appearance();
            var appearance34 = new Infragistics.Win.Appearance();
            var appearance36 = new Infragistics.Win.Appearance();
            this._heatResistanceWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this._temperatureWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this._heatFlowWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this._boundaryNameHeader = new Infragistics.Win.Misc.UltraLabel();
            this._numberWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this._numberHeader = new Infragistics.Win.Misc.UltraLabel();
            this._heatFlowHeader = new Infragistics.Win.Misc.UltraLabel();
            this._temperatureHeader = new Infragistics.Win.Misc.UltraLabel();
            this._headerLayoutGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this._boundaryNameWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this._heatResistanceHeader = new Infragistics.Win.Misc.UltraLabel();
            this._textLayoutGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this._gridTextLabel = new Infragistics.Win.Misc.UltraLabel();
            this._gridTextSize = new Brivelin.CyGUI.Controls.NumericEditor();
            this._columnHeaderLabel = new Infragistics.Win.Misc.UltraLabel();
            this._columnHeaderSize = new Brivelin.CyGUI.Controls.NumericEditor();
            this._areaWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this._areaHeader = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this._heatResistanceWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._temperatureWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._heatFlowWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._numberWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._headerLayoutGroup)).BeginInit();
            this._headerLayoutGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._boundaryNameWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._textLayoutGroup)).BeginInit();
            this._textLayoutGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._gridTextSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._columnHeaderSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._areaWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // _heatResistanceWidth
            // 
            this._heatResistanceWidth.BackColor = Color.Transparent;
            this._heatResistanceWidth.DecimalPlaces = 3;
            this._heatResistanceWidth.LabelWidth = 50;
            resources.ApplyResources(this._heatResistanceWidth, "_heatResistanceWidth");
            this._heatResistanceWidth.MaxValue = 500D;
            this._heatResistanceWidth.Name = "_heatResistanceWidth";
            this._heatResistanceWidth.Value = 1D;
            this._heatResistanceWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _temperatureWidth
            // 
            this._temperatureWidth.BackColor = Color.Transparent;
            this._temperatureWidth.DecimalPlaces = 3;
            this._temperatureWidth.LabelWidth = 50;
            resources.ApplyResources(this._temperatureWidth, "_temperatureWidth");
            this._temperatureWidth.MaxValue = 500D;
            this._temperatureWidth.Name = "_temperatureWidth";
            this._temperatureWidth.Value = 1D;
            this._temperatureWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _heatFlowWidth
            // 
            this._heatFlowWidth.BackColor = Color.Transparent;
            this._heatFlowWidth.DecimalPlaces = 3;
            this._heatFlowWidth.LabelWidth = 50;
            resources.ApplyResources(this._heatFlowWidth, "_heatFlowWidth");
            this._heatFlowWidth.MaxValue = 500D;
            this._heatFlowWidth.Name = "_heatFlowWidth";
            this._heatFlowWidth.Value = 1D;
            this._heatFlowWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _boundaryNameHeader
            // 
            appearance.BackColor = Color.Transparent;
            resources.ApplyResources(appearance, "appearance");
            appearance.ForceApplyResources = "";
            this._boundaryNameHeader.Appearance = appearance;
            resources.ApplyResources(this._boundaryNameHeader, "_boundaryNameHeader");
            this._boundaryNameHeader.Name = "_boundaryNameHeader";
            // 
            // _numberWidth
            // 
            this._numberWidth.BackColor = Color.Transparent;
            this._numberWidth.DecimalPlaces = 3;
            this._numberWidth.LabelWidth = 50;
            resources.ApplyResources(this._numberWidth, "_numberWidth");
            this._numberWidth.MaxValue = 500D;
            this._numberWidth.Name = "_numberWidth";
            this._numberWidth.Value = 1D;
            this._numberWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _numberHeader
            // 
            appearance16.BackColor = Color.Transparent;
            resources.ApplyResources(appearance16, "appearance16");
            appearance16.ForceApplyResources = "";
            this._numberHeader.Appearance = appearance16;
            resources.ApplyResources(this._numberHeader, "_numberHeader");
            this._numberHeader.Name = "_numberHeader";
            // 
            // _heatFlowHeader
            // 
            appearance6.BackColor = Color.Transparent;
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "";
            this._heatFlowHeader.Appearance = appearance6;
            resources.ApplyResources(this._heatFlowHeader, "_heatFlowHeader");
            this._heatFlowHeader.Name = "_heatFlowHeader";
            // 
            // _temperatureHeader
            // 
            appearance7.BackColor = Color.Transparent;
            resources.ApplyResources(appearance7, "appearance7");
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            appearance7.ForceApplyResources = "FontData.Name|FontData.SizeInPoints|FontData.Bold|FontData.Italic";
            this._temperatureHeader.Appearance = appearance7;
            resources.ApplyResources(this._temperatureHeader, "_temperatureHeader");
            this._temperatureHeader.Name = "_temperatureHeader";
            // 
            // _headerLayoutGroup
            // 
            this._headerLayoutGroup.Controls.Add(this._heatFlowWidth);
            this._headerLayoutGroup.Controls.Add(this._numberHeader);
            this._headerLayoutGroup.Controls.Add(this._areaWidth);
            this._headerLayoutGroup.Controls.Add(this._areaHeader);
            this._headerLayoutGroup.Controls.Add(this._heatResistanceWidth);
            this._headerLayoutGroup.Controls.Add(this._heatResistanceHeader);
            this._headerLayoutGroup.Controls.Add(this._temperatureWidth);
            this._headerLayoutGroup.Controls.Add(this._boundaryNameWidth);
            this._headerLayoutGroup.Controls.Add(this._boundaryNameHeader);
            this._headerLayoutGroup.Controls.Add(this._numberWidth);
            this._headerLayoutGroup.Controls.Add(this._heatFlowHeader);
            this._headerLayoutGroup.Controls.Add(this._temperatureHeader);
            resources.ApplyResources(this._headerLayoutGroup, "_headerLayoutGroup");
            this._headerLayoutGroup.Name = "_headerLayoutGroup";
            // 
            // _boundaryNameWidth
            // 
            this._boundaryNameWidth.BackColor = Color.Transparent;
            this._boundaryNameWidth.DecimalPlaces = 3;
            this._boundaryNameWidth.LabelWidth = 50;
            resources.ApplyResources(this._boundaryNameWidth, "_boundaryNameWidth");
            this._boundaryNameWidth.MaxValue = 500D;
            this._boundaryNameWidth.Name = "_boundaryNameWidth";
            this._boundaryNameWidth.Value = 1D;
            this._boundaryNameWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _heatResistanceHeader
            // 
            appearance8.BackColor = Color.Transparent;
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "";
            this._heatResistanceHeader.Appearance = appearance8;
            resources.ApplyResources(this._heatResistanceHeader, "_heatResistanceHeader");
            this._heatResistanceHeader.Name = "_heatResistanceHeader";
            // 
            // _textLayoutGroup
            // 
            this._textLayoutGroup.Controls.Add(this._gridTextLabel);
            this._textLayoutGroup.Controls.Add(this._gridTextSize);
            this._textLayoutGroup.Controls.Add(this._columnHeaderLabel);
            this._textLayoutGroup.Controls.Add(this._columnHeaderSize);
            resources.ApplyResources(this._textLayoutGroup, "_textLayoutGroup");
            this._textLayoutGroup.Name = "_textLayoutGroup";
            // 
            // _gridTextLabel
            // 
            resources.ApplyResources(appearance31, "appearance31");
            appearance31.ForceApplyResources = "";
            this._gridTextLabel.Appearance = appearance31;
            resources.ApplyResources(this._gridTextLabel, "_gridTextLabel");
            this._gridTextLabel.Name = "_gridTextLabel";
            // 
            // _gridTextSize
            // 
            this._gridTextSize.BackColor = Color.Transparent;
            this._gridTextSize.DecimalPlaces = 3;
            this._gridTextSize.LabelWidth = 50;
            resources.ApplyResources(this._gridTextSize, "_gridTextSize");
            this._gridTextSize.MaxValue = 500D;
            this._gridTextSize.Name = "_gridTextSize";
            this._gridTextSize.Value = 1D;
            this._gridTextSize.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _columnHeaderLabel
            // 
            resources.ApplyResources(appearance34, "appearance34");
            appearance34.ForceApplyResources = "";
            this._columnHeaderLabel.Appearance = appearance34;
            resources.ApplyResources(this._columnHeaderLabel, "_columnHeaderLabel");
            this._columnHeaderLabel.Name = "_columnHeaderLabel";
            // 
            // _columnHeaderSize
            // 
            this._columnHeaderSize.BackColor = Color.Transparent;
            this._columnHeaderSize.DecimalPlaces = 3;
            this._columnHeaderSize.LabelWidth = 50;
            resources.ApplyResources(this._columnHeaderSize, "_columnHeaderSize");
            this._columnHeaderSize.MaxValue = 500D;
            this._columnHeaderSize.Name = "_columnHeaderSize";
            this._columnHeaderSize.Value = 1D;
            this._columnHeaderSize.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _areaWidth
            // 
            this._areaWidth.BackColor = Color.Transparent;
            this._areaWidth.DecimalPlaces = 3;
            this._areaWidth.LabelWidth = 50;
            resources.ApplyResources(this._areaWidth, "_areaWidth");
            this._areaWidth.MaxValue = 500D;
            this._areaWidth.Name = "_areaWidth";
            this._areaWidth.Value = 1D;
            this._areaWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // _areaHeader
            // 
            appearance36.BackColor = Color.Transparent;
            resources.ApplyResources(appearance36, "appearance36");
            resources.ApplyResources(appearance36.FontData, "appearance36.FontData");
            appearance36.ForceApplyResources = "FontData.Name|FontData.SizeInPoints|FontData.Bold|FontData.Italic";
            this._areaHeader.Appearance = appearance36;
            resources.ApplyResources(this._areaHeader, "_areaHeader");
            this._areaHeader.Name = "_areaHeader";
            // 
            // BoundaryLegend3DPage
            // 
            this.Controls.Add(this._headerLayoutGroup);
            this.Controls.Add(this._textLayoutGroup);
            this.Name = "BoundaryLegend3DPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this._heatResistanceWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._temperatureWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._heatFlowWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._numberWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._headerLayoutGroup)).EndInit();
            this._headerLayoutGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._boundaryNameWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._textLayoutGroup)).EndInit();
            this._textLayoutGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._gridTextSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._columnHeaderSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._areaWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        #endregion

        // controls
        private IContainer components;
        /// <summary>
        /// InitializeComponent sets up every editor as a length value with three decimals, a
        /// maximum of 500 and a starting value of 1; UpdateDialogData then replaces that value with
        /// the properties' value.
        /// </summary>
        private NumericEditor _heatResistanceWidth;
        private NumericEditor _temperatureWidth;
        private NumericEditor _heatFlowWidth;
        private Infragistics.Win.Misc.UltraLabel _boundaryNameHeader;
        private NumericEditor _numberWidth;
        private Infragistics.Win.Misc.UltraLabel _numberHeader;
        private Infragistics.Win.Misc.UltraLabel _heatFlowHeader;
        private Infragistics.Win.Misc.UltraLabel _temperatureHeader;
        /// <summary>
        /// Holds the six column-width editors and their header labels, while _textLayoutGroup holds
        /// the two text-size editors and their labels.
        /// </summary>
        private Infragistics.Win.Misc.UltraGroupBox _headerLayoutGroup;
        private NumericEditor _boundaryNameWidth;
        private Infragistics.Win.Misc.UltraLabel _heatResistanceHeader;
        private Infragistics.Win.Misc.UltraGroupBox _textLayoutGroup;
        private Infragistics.Win.Misc.UltraLabel _gridTextLabel;
        private NumericEditor _gridTextSize;
        private Infragistics.Win.Misc.UltraLabel _columnHeaderLabel;
        private NumericEditor _columnHeaderSize;
        private NumericEditor _areaWidth;
        private Infragistics.Win.Misc.UltraLabel _areaHeader;
    }
}
