/*
 * Shows the GridSettings object held in Data on a dialog page and writes the user's edits back to
 * it. UpdateDialogData works in one direction per call: with false it fills the controls from the
 * settings, and with true it stores the controls into the settings. The grid size is shown either
 * as one of four preset option entries or as a fifth custom entry backed by a numeric editor. Each
 * control's change event ends in CheckedChanged, which raises OnDialogPageChanged. The
 * updatingDialogData flag makes calls that come in during a transfer return NoOperation, because
 * setting the controls fires those same events.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Contains GUI for grid settings.
    /// </summary>
    public class GridSettingsPage : CyUserDialogPage
    {
        #region Private Members
        private CheckBox m_gridEnableCheckBox;
        private Infragistics.Win.Misc.UltraGroupBox m_gridSizeGroupBox;
        /// <summary>
        /// Holds five items in order. Indices 0 to 3 match the four step constants below, and index
        /// 4 is the custom size read from m_gridNumeric.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraOptionSet m_gridOption;
        private Brivelin.CyGUI.Controls.NumericEditor m_gridNumeric;

        private Infragistics.Win.Misc.UltraGroupBox m_radialSugGroupBox;
        private Brivelin.CyGUI.Controls.NumericEditor m_radialNumeric;
        private CheckBox m_radialEnableCheckBox;
        private Label m_radialLabel;
        private CheckBox m_radialLengthCheck;
        private CheckBox m_radialPointCheck;

        private IContainer components;

        // grid steps
        private const float BRIVELIN_GRID_STEP_025 = 0.125F;
        /// <summary>
        /// UpdateDialogData compares these with exact float equality. The values 0.125, 0.25, 0.5
        /// and 1.0 are exact in binary, so a stored preset matches its constant. The GridSettings
        /// default of 0.5F equals the index 2 preset, which is also the designer's initial
        /// CheckedIndex.
        /// </summary>
        private const float BRIVELIN_GRID_STEP_05 = 0.25F;
        private const float BRIVELIN_GRID_STEP_1 = 0.5F;
        private const float BRIVELIN_GRID_STEP_2 = 1.0F;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes an instance of the GridSettingsPage class.
        /// </summary>
        public GridSettingsPage()
        {
            InitializeComponent();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; 
        /// otherwise, false.</param>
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

        /// <summary>
        /// Updates the dialog data.
        /// </summary>
        /// <param name="updateDialogData">Determines the direction of 
        /// the data update.</param>
        /// <returns>Result of the data update. </returns>
        override protected UpdateDialogDataResult UpdateDialogData(
            bool updateDialogData)
        {
            UpdateDialogDataResult r = UpdateDialogDataResult.NoOperation;

            // Any call made while a transfer is running returns NoOperation and touches neither
            // the controls nor the settings.
            if (this.updatingDialogData)
            {
                return r;
            }

            GridSettings settings = Data as GridSettings;
            if (settings == null)
            {
                // Returns without setting the guard flag, so a later call with valid Data still
                // runs.
                return UpdateDialogDataResult.DataInvalid;
            }

            // Set before any control is assigned, because those assignments raise change events.
            updatingDialogData = true;

            if (updateDialogData == false)
            {
                m_gridEnableCheckBox.Checked = settings.Enabled;


                // A size that matches none of the presets, such as 0.3, falls through to index 4
                // and is shown in the numeric editor. When a preset matches, the numeric editor
                // keeps whatever value it had before.
                if (settings.GridSize == BRIVELIN_GRID_STEP_025)
                    m_gridOption.CheckedIndex = 0;
                else if (settings.GridSize == BRIVELIN_GRID_STEP_05)
                    m_gridOption.CheckedIndex = 1;
                else if (settings.GridSize == BRIVELIN_GRID_STEP_1)
                    m_gridOption.CheckedIndex = 2;
                else if (settings.GridSize == BRIVELIN_GRID_STEP_2)
                    m_gridOption.CheckedIndex = 3;
                else
                {
                    m_gridOption.CheckedIndex = 4;
                    m_gridNumeric.Value = settings.GridSize;
                }

                m_radialEnableCheckBox.Checked = settings.RadialGridEnabled;
                m_radialNumeric.Value = settings.RadialDivision;
                m_radialLengthCheck.Checked = settings.RadialLengthDivision;
                m_radialPointCheck.Checked = settings.RadialProjectPoint;

                r = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                // save GUI fields

                settings.Enabled = m_gridEnableCheckBox.Checked;

                // Any index other than 0 to 3 takes the size from the numeric editor.
                switch (m_gridOption.CheckedIndex)
                {
                    case 0:
                        settings.GridSize = BRIVELIN_GRID_STEP_025;
                        break;
                    case 1:
                        settings.GridSize = BRIVELIN_GRID_STEP_05;
                        break;
                    case 2:
                        settings.GridSize = BRIVELIN_GRID_STEP_1;
                        break;
                    case 3:
                        settings.GridSize = BRIVELIN_GRID_STEP_2;
                        break;
                    default:
                        // The editor value is narrowed to float, so any precision beyond float is
                        // lost.
                        settings.GridSize = (float)(double)m_gridNumeric.Value;
                        break;
                }

                // radial
                settings.RadialGridEnabled = m_radialEnableCheckBox.Checked;
                settings.RadialDivision = m_radialNumeric.Value;
                settings.RadialLengthDivision = m_radialLengthCheck.Checked;
                settings.RadialProjectPoint = m_radialPointCheck.Checked;

                r = UpdateDialogDataResult.DataValidated;
            }

            #region enabling controls
            // Runs in both directions, so the enabled state follows the values just loaded or
            // saved. The numeric editor is editable only while the custom entry, index 4, is
            // selected.
            m_gridSizeGroupBox.Enabled = m_gridEnableCheckBox.Checked;
            if (m_gridOption.CheckedIndex != 4)
            {
                m_gridNumeric.Enabled = false;
            }
            else
            {
                m_gridNumeric.Enabled = true;
            }
            #endregion

            // Every path that set the flag reaches this line, so the page accepts transfers again
            // afterwards.
            updatingDialogData = false;

            return r;
        }

        /// <summary>
        /// Enabling OK button
        /// </summary>
        private void CheckedChanged(Object sender, EventArgs e)
        {
            // Each checkbox, both numeric editors and the option set's Click and ValueChanged
            // events route here. The original sender is passed on unchanged.
            this.OnDialogPageChanged(sender, e);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GridSettingsPage));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
            this.m_gridEnableCheckBox = new System.Windows.Forms.CheckBox();
            this.m_gridSizeGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_gridNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_gridOption = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.m_radialSugGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_radialPointCheck = new System.Windows.Forms.CheckBox();
            this.m_radialLengthCheck = new System.Windows.Forms.CheckBox();
            this.m_radialLabel = new System.Windows.Forms.Label();
            this.m_radialNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_radialEnableCheckBox = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.m_gridSizeGroupBox)).BeginInit();
            this.m_gridSizeGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_gridNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_gridOption)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_radialSugGroupBox)).BeginInit();
            this.m_radialSugGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_radialNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // m_gridEnableCheckBox
            // 
            this.m_gridEnableCheckBox.Checked = true;
            this.m_gridEnableCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
            resources.ApplyResources(this.m_gridEnableCheckBox, "m_gridEnableCheckBox");
            this.m_gridEnableCheckBox.Name = "m_gridEnableCheckBox";
            this.m_gridEnableCheckBox.CheckedChanged += new System.EventHandler(this.CheckedChanged);
            // 
            // m_gridSizeGroupBox
            // 
            this.m_gridSizeGroupBox.Controls.Add(this.m_gridNumeric);
            this.m_gridSizeGroupBox.Controls.Add(this.m_gridOption);
            resources.ApplyResources(this.m_gridSizeGroupBox, "m_gridSizeGroupBox");
            this.m_gridSizeGroupBox.Name = "m_gridSizeGroupBox";
            // 
            // m_gridNumeric
            // 
            this.m_gridNumeric.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_gridNumeric, "m_gridNumeric");
            this.m_gridNumeric.MaxValue = 200;
            this.m_gridNumeric.Name = "m_gridNumeric";
            this.m_gridNumeric.Value = 0.5;
            this.m_gridNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            this.m_gridNumeric.ValueChanged += new System.EventHandler(this.CheckedChanged);
            // 
            // m_gridOption
            // 
            this.m_gridOption.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.m_gridOption.CheckedIndex = 2;
            valueListItem1.DataValue = "0.125";
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem2.DataValue = "0.25";
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem3.DataValue = "0.5";
            resources.ApplyResources(valueListItem3, "valueListItem3");
            valueListItem4.DataValue = "1";
            resources.ApplyResources(valueListItem4, "valueListItem4");
            valueListItem5.DataValue = "Item5";
            resources.ApplyResources(valueListItem5, "valueListItem5");
            this.m_gridOption.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4,
            valueListItem5});
            this.m_gridOption.ItemSpacingVertical = 2;
            resources.ApplyResources(this.m_gridOption, "m_gridOption");
            this.m_gridOption.Name = "m_gridOption";
            this.m_gridOption.Click += new System.EventHandler(this.CheckedChanged);
            this.m_gridOption.ValueChanged += new System.EventHandler(this.CheckedChanged);
            // 
            // m_radialSugGroupBox
            // 
            this.m_radialSugGroupBox.Controls.Add(this.m_radialPointCheck);
            this.m_radialSugGroupBox.Controls.Add(this.m_radialLengthCheck);
            this.m_radialSugGroupBox.Controls.Add(this.m_radialLabel);
            this.m_radialSugGroupBox.Controls.Add(this.m_radialNumeric);
            resources.ApplyResources(this.m_radialSugGroupBox, "m_radialSugGroupBox");
            this.m_radialSugGroupBox.Name = "m_radialSugGroupBox";
            // 
            // m_radialPointCheck
            // 
            resources.ApplyResources(this.m_radialPointCheck, "m_radialPointCheck");
            this.m_radialPointCheck.Name = "m_radialPointCheck";
            this.m_radialPointCheck.UseVisualStyleBackColor = true;
            this.m_radialPointCheck.CheckedChanged += new System.EventHandler(this.CheckedChanged);
            // 
            // m_radialLengthCheck
            // 
            resources.ApplyResources(this.m_radialLengthCheck, "m_radialLengthCheck");
            this.m_radialLengthCheck.Name = "m_radialLengthCheck";
            this.m_radialLengthCheck.UseVisualStyleBackColor = true;
            this.m_radialLengthCheck.CheckedChanged += new System.EventHandler(this.CheckedChanged);
            // 
            // m_radialLabel
            // 
            resources.ApplyResources(this.m_radialLabel, "m_radialLabel");
            this.m_radialLabel.Name = "m_radialLabel";
            // 
            // m_radialNumeric
            // 
            this.m_radialNumeric.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_radialNumeric, "m_radialNumeric");
            this.m_radialNumeric.MaxValue = 90;
            this.m_radialNumeric.Name = "m_radialNumeric";
            this.m_radialNumeric.Value = 1.0;
            this.m_radialNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            this.m_radialNumeric.ValueChanged += new System.EventHandler(this.CheckedChanged);
            // 
            // m_radialEnableCheckBox
            // 
            resources.ApplyResources(this.m_radialEnableCheckBox, "m_radialEnableCheckBox");
            this.m_radialEnableCheckBox.Name = "m_radialEnableCheckBox";
            this.m_radialEnableCheckBox.CheckedChanged += new System.EventHandler(this.CheckedChanged);
            // 
            // GridSettingsPage
            // 
            this.Controls.Add(this.m_radialSugGroupBox);
            this.Controls.Add(this.m_radialEnableCheckBox);
            this.Controls.Add(this.m_gridSizeGroupBox);
            this.Controls.Add(this.m_gridEnableCheckBox);
            this.Name = "GridSettingsPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.m_gridSizeGroupBox)).EndInit();
            this.m_gridSizeGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_gridNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_gridOption)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_radialSugGroupBox)).EndInit();
            this.m_radialSugGroupBox.ResumeLayout(false);
            this.m_radialSugGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_radialNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        #endregion
    }
}
