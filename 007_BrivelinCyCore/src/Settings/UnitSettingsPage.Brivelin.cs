/*
 * Builds the unit page: a two-column list view of per-unit formats, and a group box holding the
 * metric and decimal-mark check boxes, a precision combo box and a preview.
 */
using System.Windows.Forms;

using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ControlListView;

namespace Brivelin.CyCore.Settings
{
    partial class UnitSettingsPage
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private GroupBox settingsGroupBox;
        private CheckBox useMetricCheckbox;
        private Label precisionLabel;
        private Label previewLabelLabel;
        private Label previewLabel;
        private Panel previewPanel;

        private FractionalPrecisionComboBox fractionalComboBox;
        /// <summary>
        /// Rows are added by AddUnit in unit order; UpdateDialogData reads row i back into unit i.
        /// </summary>
        private ControlListView listViewUnitSettings;
        private CheckBox useDecimalMarksCheckbox;

        #region Methods
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

            CLVColumn clvColumn1 = new CLVColumn();
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof(UnitSettingsPage));
            CLVColumn clvColumn2 = new CLVColumn();
            this.listViewUnitSettings = new ControlListView();
            this.settingsGroupBox = new System.Windows.Forms.GroupBox();
            this.fractionalComboBox = new FractionalPrecisionComboBox();
            this.previewPanel = new System.Windows.Forms.Panel();
            this.previewLabel = new System.Windows.Forms.Label();
            this.previewLabelLabel = new System.Windows.Forms.Label();
            this.precisionLabel = new System.Windows.Forms.Label();
            this.useMetricCheckbox = new System.Windows.Forms.CheckBox();
            this.useDecimalMarksCheckbox = new System.Windows.Forms.CheckBox();
            this.settingsGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fractionalComboBox)).BeginInit();
            this.previewPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // listViewUnitSettings
            // 
            this.listViewUnitSettings.AllowColumnResize = false;
            this.listViewUnitSettings.BackColor = System.Drawing.SystemColors.ControlLightLight;
            clvColumn1.Name = "column";
            resources.ApplyResources(clvColumn1, "clvColumn1");
            clvColumn1.Width = 144;
            clvColumn2.Name = "format";
            resources.ApplyResources(clvColumn2, "clvColumn2");
            clvColumn2.Width = 170;
            this.listViewUnitSettings.Columns.AddRange(new CLVColumn[] {
            clvColumn1,
            clvColumn2});
            this.listViewUnitSettings.ItemHeight = 17;
            resources.ApplyResources(this.listViewUnitSettings, "listViewUnitSettings");
            this.listViewUnitSettings.Name = "listViewUnitSettings";
            this.listViewUnitSettings.SortType = SortType.None;
            // 
            // settingsGroupBox
            // 
            this.settingsGroupBox.Controls.Add(this.fractionalComboBox);
            this.settingsGroupBox.Controls.Add(this.previewPanel);
            this.settingsGroupBox.Controls.Add(this.precisionLabel);
            this.settingsGroupBox.Controls.Add(this.useDecimalMarksCheckbox);
            this.settingsGroupBox.Controls.Add(this.useMetricCheckbox);
            resources.ApplyResources(this.settingsGroupBox, "settingsGroupBox");
            this.settingsGroupBox.Name = "settingsGroupBox";
            this.settingsGroupBox.TabStop = false;
            // 
            // fractionalComboBox
            // 
            this.fractionalComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.fractionalComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.fractionalComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.fractionalComboBox, "fractionalComboBox");
            this.fractionalComboBox.Name = "fractionalComboBox";
            this.fractionalComboBox.SelectedIndexChanged += new System.EventHandler(this.OnDialogPageChanged);
            // 
            // previewPanel
            // 
            this.previewPanel.BackColor = System.Drawing.Color.LightSteelBlue;
            this.previewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.previewPanel.Controls.Add(this.previewLabel);
            this.previewPanel.Controls.Add(this.previewLabelLabel);
            resources.ApplyResources(this.previewPanel, "previewPanel");
            this.previewPanel.Name = "previewPanel";
            // 
            // previewLabel
            // 
            resources.ApplyResources(this.previewLabel, "previewLabel");
            this.previewLabel.Name = "previewLabel";
            // 
            // previewLabelLabel
            // 
            resources.ApplyResources(this.previewLabelLabel, "previewLabelLabel");
            this.previewLabelLabel.Name = "previewLabelLabel";
            // 
            // precisionLabel
            // 
            resources.ApplyResources(this.precisionLabel, "precisionLabel");
            this.precisionLabel.Name = "precisionLabel";
            // 
            // useMetricCheckbox
            // 
            resources.ApplyResources(this.useMetricCheckbox, "useMetricCheckbox");
            this.useMetricCheckbox.Name = "useMetricCheckbox";
            this.useMetricCheckbox.UseVisualStyleBackColor = true;
            this.useMetricCheckbox.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);
            // 
            // useDecimalMarksCheckbox
            // 
            resources.ApplyResources(this.useDecimalMarksCheckbox, "useDecimalMarksCheckbox");
            this.useDecimalMarksCheckbox.Name = "useDecimalMarksCheckbox";
            this.useDecimalMarksCheckbox.UseVisualStyleBackColor = true;
            this.useDecimalMarksCheckbox.CheckedChanged += new System.EventHandler(this.OnDialogPageChanged);
            // 
            // UnitSettingsPage
            // 
            this.Controls.Add(this.settingsGroupBox);
            this.Controls.Add(this.listViewUnitSettings);
            this.Name = "UnitSettingsPage";
            resources.ApplyResources(this, "$this");
            this.settingsGroupBox.ResumeLayout(false);
            this.settingsGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fractionalComboBox)).EndInit();
            this.previewPanel.ResumeLayout(false);
            this.previewPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
