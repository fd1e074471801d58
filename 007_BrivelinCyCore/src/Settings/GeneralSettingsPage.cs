/*
 * Dialog page that shows the GeneralSettings data in a check box and writes the box state back.
 * The dialog framework calls UpdateDialogData with false to fill the control from the data, and
 * with true to copy the control back into the data. Each change of the check box is passed on
 * through OnDialogPageChanged, so the hosting dialog learns that the page was edited.
 * GeneralSettings.AddDialogPages creates the page and gives it the settings object through
 * SetDataReference.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using System.Drawing;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Application Page im Sheet Dialog
    /// </summary>
    
    public class GeneralSettingsPage : CyUserDialogPage
    {
        private IContainer container = null;
        private System.Windows.Forms.CheckBox checkBoxShowRulers;
        private System.Windows.Forms.CheckBox checkBoxUseWindowsFileDialog;

        #region Konstruktion/Destruktion

        /// <summary>
        /// Konstruktor
        /// </summary>

        public GeneralSettingsPage()
            : base()
        {
            this.InitializeComponent();
            this.checkBoxUseWindowsFileDialog.CheckedChanged += new System.EventHandler(this.OnCheckBoxChanged);
        }

        #endregion

        #region interne Implementation der Basisklasse

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // The flag blocks re-entry: any call made while a transfer is running returns
            // NoOperation instead of copying again, for example one set off by the CheckedChanged
            // event that setting Checked can raise.
            if (this.updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }
            // If no data is attached or it is not a GeneralSettings, DataInvalid is returned and
            // the flag is never set.
            GeneralSettings settings = this.Data as GeneralSettings;
            if (settings == null)
            {
                return UpdateDialogDataResult.DataInvalid;
            }

            this.updatingDialogData = true;

            UpdateDialogDataResult result;
            if (updateDialogData == false)  // Daten an Controls übergeben
            {
                this.checkBoxUseWindowsFileDialog.Checked = settings.UseWindowsFileDialog;
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else // Controls an Daten übergeben
            {
                settings.UseWindowsFileDialog = this.checkBoxUseWindowsFileDialog.Checked;
                result = UpdateDialogDataResult.DataValidated;
            }

            this.updatingDialogData = false;
            return result;
        }

        /// <summary>
        /// Each change of the check box is forwarded with its sender and args, which marks the page
        /// as changed for the dialog.
        /// </summary>
        private void OnCheckBoxChanged(object sender, System.EventArgs e)
        {
            this.OnDialogPageChanged(sender, e);
        }

        #endregion

        #region zugekaufte Methoden

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        
        protected override void Dispose(bool disposing)
        {
            // Components in the container are released only on an explicit dispose; base.Dispose
            // runs in both cases.
            if (disposing)
            {
                if (container != null)
                {
                    container.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.checkBoxShowRulers = new System.Windows.Forms.CheckBox();
            this.checkBoxUseWindowsFileDialog = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // checkBoxShowRulers
            // 
            this.checkBoxShowRulers.AutoSize = true;
            this.checkBoxShowRulers.Location = new System.Drawing.Point(-15, -15);
            this.checkBoxShowRulers.Name = "checkBoxShowRulers";
            this.checkBoxShowRulers.Size = new System.Drawing.Size(80, 17);
            this.checkBoxShowRulers.TabIndex = 0;
            this.checkBoxShowRulers.Text = "checkBoxShowRulers";
            this.checkBoxShowRulers.UseVisualStyleBackColor = true;
            // 
            // checkBoxUseWindowsFileDialog
            // 
            this.checkBoxUseWindowsFileDialog.AutoSize = true;
            this.checkBoxUseWindowsFileDialog.Location = new System.Drawing.Point(16, 15);
            this.checkBoxUseWindowsFileDialog.Name = "checkBoxUseWindowsFileDialog";
            this.checkBoxUseWindowsFileDialog.Size = new System.Drawing.Size(173, 17);
            this.checkBoxUseWindowsFileDialog.TabIndex = 1;
            this.checkBoxUseWindowsFileDialog.Text = "checkBoxUseWindowsFileDialog";
            this.checkBoxUseWindowsFileDialog.UseVisualStyleBackColor = true;
            // 
            // GeneralSettingsPage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.checkBoxUseWindowsFileDialog);
            this.Controls.Add(this.checkBoxShowRulers);
            this.Name = "GeneralSettingsPage";
            this.Size = new System.Drawing.Size(296, 322);
            this.Text = "GeneralSettingsPage";
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        
        #endregion
    }
}
