/*
 * Provides a dialog page that edits a ToolPOVData: height, angle, field of view, orthographic
 * mode, an update-all flag, and whether the target is fixed or one of the data's view maps.
 * Initialization fills the combo box with view names in the order of ViewMaps, so a combo index is
 * also an index into that list. UpdateDialogData copies values from the controls into the data or
 * back, and the updatingDialogData flag makes a call arriving during a copy return NoOperation.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Cursors;
using Brivelin.CyGUI.Controls;
using Infragistics.Win.UltraWinEditors;
using System.ComponentModel;
using Infragistics.Win.Misc;

namespace Brivelin.CyCore.Tools
{
    public class ToolPOVDataPage : CyUserDialogPage
    {
        #region Private members
        private IContainer components;
        private UltraGroupBox poVGroup;
        private UltraCheckEditor orthoView;
        private NumericEditor height;
        private Label label9;
        private NumericEditor angle;
        private Label label10;
        private UltraGroupBox comboGroup;
        private RadioButton fixedCombo;
        private RadioButton viewCombo;
        private UltraCheckEditor updateAll;
        private ComboBox comboBox;
        private NumericEditor fieldOfView;
        private Label labelFieldOfView; 
        #endregion

        #region Protected methods
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            // Filling is skipped when Data is not a ToolPOVData; the base initialization runs in
            // either case.
            ToolPOVData pOVData = Data as ToolPOVData;
            if (pOVData != null){
                foreach (IViewMap map in pOVData.ViewMaps)
                {
                    this.comboBox.Items.Add(map.View.ViewName);
                }
                if (comboBox.Items.Count > 0)
                {
                    // Raised while the selection is set, so any update that the selection change
                    // leads to returns NoOperation.
                    updatingDialogData = true;
                    // With a target, its entry is selected and the view radio checked; without one
                    // the first name is selected and the radios are left alone.
                    if (pOVData.TargetViewMap != null) {
                        comboBox.SelectedIndex = pOVData.ViewMaps.IndexOf(pOVData.TargetViewMap);
                        viewCombo.Checked = true;    
                    }
                    else {
                        comboBox.SelectedIndex = 0;
                    }
                    updatingDialogData = false;
                }
            }
            base.OnInitDialogPage(sender, e);
        }

        /// <summary>
        /// true copies the controls into the data and returns DataValidated; false copies the data
        /// into the controls and returns DialogUpdated.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            if (updatingDialogData)
                return UpdateDialogDataResult.NoOperation;

            ToolPOVData pOVData = Data as ToolPOVData;
            if (pOVData == null)
                return UpdateDialogDataResult.DataTypeInvalid;

            updatingDialogData = true;
            UpdateDialogDataResult result;
            if (updateDialogData)
            {
                pOVData.Height = height.Value;
                pOVData.Angle = angle.Value;
                pOVData.FieldOfView = fieldOfView.Value;

                pOVData.Ortho = this.orthoView.Checked;
                pOVData.UpdateAll = this.updateAll.Checked;

                // Relies on the combo's selected index being a valid index into ViewMaps whenever
                // the view radio is checked.
                if (this.fixedCombo.Checked)
                    pOVData.TargetViewMap = null;
                else
                    pOVData.TargetViewMap = pOVData.ViewMaps[this.comboBox.SelectedIndex];
               
                result = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                height.Value = pOVData.Height;
                angle.Value = pOVData.Angle;

                this.orthoView.Checked = pOVData.Ortho;
                this.fieldOfView.Value = pOVData.FieldOfView;
                this.updateAll.Checked = pOVData.UpdateAll ;
               
                // The fixed radio is chosen when there is no target or no view maps, so the view
                // radio is never checked for an empty list.
                if (pOVData.TargetViewMap == null || pOVData.ViewMaps.Count == 0)
                    this.fixedCombo.Checked = true;
                else
                    this.viewCombo.Checked = true;

                // With no view maps, both the view choice and the update-all option are disabled.
                this.viewCombo.Enabled = pOVData.ViewMaps.Count > 0;
                this.updateAll.Enabled = pOVData.ViewMaps.Count > 0;

                result = UpdateDialogDataResult.DialogUpdated;
            }

            SetupLayout();
            // Cleared only on this path; the early returns above leave the flag untouched.
            updatingDialogData = false;
            return result;
        } 
        #endregion

        #region Private methods
        private void SetupLayout()
        {
        }
        #endregion

        #region Dispose
        public ToolPOVDataPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ToolPOVDataPage));
            this.poVGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.fieldOfView = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelFieldOfView = new System.Windows.Forms.Label();
            this.angle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label10 = new System.Windows.Forms.Label();
            this.orthoView = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.height = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label9 = new System.Windows.Forms.Label();
            this.comboGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.fixedCombo = new System.Windows.Forms.RadioButton();
            this.viewCombo = new System.Windows.Forms.RadioButton();
            this.comboBox = new System.Windows.Forms.ComboBox();
            this.updateAll = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();

            ((System.ComponentModel.ISupportInitialize)(this.poVGroup)).BeginInit();
            this.poVGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.height)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.angle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.comboGroup)).BeginInit();
            this.comboGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fieldOfView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();

            //poVGroup
            this.poVGroup.Controls.Add(this.fieldOfView);
            this.poVGroup.Controls.Add(this.labelFieldOfView);
            this.poVGroup.Controls.Add(this.angle);
            this.poVGroup.Controls.Add(this.label10);
            this.poVGroup.Controls.Add(this.orthoView);
            this.poVGroup.Controls.Add(this.height);
            this.poVGroup.Controls.Add(this.label9);
            resources.ApplyResources(this.poVGroup, "poVGroup");
            this.poVGroup.Name = "poVGroup";

            //Ortho View
            resources.ApplyResources(this.orthoView, "orthoView");
            this.orthoView.Name = "orthoView";

            //height
            this.height.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.height, "height");
            this.height.MaxValue = 10;
            this.height.Name = "height";
            this.height.Value = 1.75;
            this.height.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            //label9
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            //angle
            this.angle.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.angle, "angle");
            this.angle.MaxValue = 0.7853981633974483;
            this.angle.MinValue = -0.7853981633974483;
            this.angle.Name = "angle";
            this.angle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            //label10
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            //comboGroup
            this.comboGroup.Controls.Add(this.updateAll);
            this.comboGroup.Controls.Add(this.comboBox);
            this.comboGroup.Controls.Add(this.viewCombo);
            this.comboGroup.Controls.Add(this.fixedCombo);
            resources.ApplyResources(this.comboGroup, "comboGroup");
            this.comboGroup.Name = "comboGroup";

            //fixedCombo
            resources.ApplyResources(this.fixedCombo, "fixedCombo");
            this.fixedCombo.Name = "fixedCombo";
            this.fixedCombo.TabStop = true;
            this.fixedCombo.UseVisualStyleBackColor = true;

            //viewCombo
            resources.ApplyResources(this.viewCombo, "viewCombo");
            this.viewCombo.Name = "viewCombo";
            this.viewCombo.TabStop = true;
            this.viewCombo.UseVisualStyleBackColor = true;

            //comboBox
            this.comboBox.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox, "comboBox");
            this.comboBox.Name = "comboBox";

            //updateAll
            resources.ApplyResources(this.updateAll, "updateAll");
            this.updateAll.Name = "updateAll";

            //fieldOfView
            this.fieldOfView.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.fieldOfView, "fieldOfView");
            this.fieldOfView.MaxValue = 3.125;
            this.fieldOfView.MinValue = 0.045;
            this.fieldOfView.Name = "fieldOfView";
            this.fieldOfView.Value = 0.7853981633974483;
            this.fieldOfView.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            //labelFieldOfView
            resources.ApplyResources(this.labelFieldOfView, "labelFieldOfView");
            this.labelFieldOfView.Name = "labelFieldOfView";

            //ToolPOVDataPage
            this.Controls.Add(this.comboGroup);
            this.Controls.Add(this.poVGroup);
            this.Name = "ToolPOVDataPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.poVGroup)).EndInit();
            this.poVGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.height)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.angle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.comboGroup)).EndInit();
            this.comboGroup.ResumeLayout(false);
            this.comboGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fieldOfView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
