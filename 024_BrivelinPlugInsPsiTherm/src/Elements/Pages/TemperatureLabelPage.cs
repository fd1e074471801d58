/*
 * Dialog page for a temperature label. It offers a numeric temperature editor (range -999 to 999,
 * three decimals) and a checkbox bound to AutoTemp. UpdateDialogData fills these controls from the
 * TemperatureLabelProperties in Data, or writes them back. The updatingDialogData flag stops a
 * call made while the controls are being filled.
 */
#region Using directives...
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win.Misc;
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm.Elements.Text;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Controls;
#endregion Us

namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
	/// <summary>
	/// class TemperatureLabelPage
	/// </summary>
	public class TemperatureLabelPage : CyUserDialogPage
	{
		public TemperatureLabelPage()
		{
			InitializeComponent();
		}

		#region Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TemperatureLabelPage));
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.numTemp = new NumericEditor();
            this.check2400 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            ((System.ComponentModel.ISupportInitialize)(this.numTemp)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.check2400)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraLabel2
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "";
            this.ultraLabel2.Appearance = appearance1;
            resources.ApplyResources(this.ultraLabel2, "ultraLabel2");
            this.ultraLabel2.Name = "ultraLabel2";
            // 
            // numTemp
            // 
            this.numTemp.BackColor = System.Drawing.Color.Transparent;
            this.numTemp.DecimalPlaces = 3;
            this.numTemp.LabelWidth = 40;
            resources.ApplyResources(this.numTemp, "numTemp");
            this.numTemp.MaxValue = 999F;
            this.numTemp.MinValue = -999F;
            this.numTemp.Name = "numTemp";
            this.numTemp.Value = 1F;
            // 
            // check2400
            // 
            resources.ApplyResources(this.check2400, "check2400");
            this.check2400.Name = "check2400";
            // 
            // TemperatureLabelPage
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.check2400);
            this.Controls.Add(this.numTemp);
            this.Controls.Add(this.ultraLabel2);
            this.Name = "TemperatureLabelPage";
            ((System.ComponentModel.ISupportInitialize)(this.numTemp)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.check2400)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion Designer generated code

        #region IDispose stuff...
        /// <summary>
        ///  Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on explicit disposal, not during finalization.
            if(disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }
        #endregion IDispose stuff

        #region overridden methods...

        /// <summary>
        /// With false it copies Temperature and AutoTemp into the controls and returns UPDATED.
        /// With true it copies them back and returns UPDATED_AND_APPLIED. Null or mistyped Data
        /// gives ACCEPTED, and an exception gives QUIT.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // Do not discard changes
                if (updatingDialogData)
                {
                    // A call made while the controls are being filled returns here, so partly
                    // filled controls are not written back.
                    return UpdateDialogDataResult.QUIT;
                }

                TemperatureLabelProperties properties = Data as TemperatureLabelProperties;

                if (properties == null)
                {
                    return UpdateDialogDataResult.ACCEPTED;
                }

                UpdateDialogDataResult retVal = UpdateDialogDataResult.QUIT;

                // Transfer data
                if (!updateDialogData)
                {
                    // Set before the controls change, so any nested call stops at the guard with
                    // QUIT.
                    updatingDialogData = true;

                    numTemp.Value = properties.Temperature;
                    check2400.Checked = properties.AutoTemp;

                    retVal = UpdateDialogDataResult.UPDATED;
                }
                else // Update backing store
                {
                    // Both values are written unconditionally; nothing here ties Temperature to
                    // AutoTemp.
                    properties.Temperature = numTemp.Value;
                    properties.AutoTemp = check2400.Checked;
                    
                    retVal = UpdateDialogDataResult.UPDATED_AND_APPLIED;
                }

                updatingDialogData = false;

                return retVal;
            }
            catch (Exception ex)
            {
                // Reset on failure so later transfers are not blocked. Only the stack trace is
                // logged, at DEBUG level.
                updatingDialogData = false;
                Logging.Log(this, ex.StackTrace, LoggingType.DEBUG);
                return UpdateDialogDataResult.QUIT;
            }
        }

        #endregion Overridden methods...

		#region members...

        private System.ComponentModel.IContainer components;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private NumericEditor numTemp;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor check2400;

		#region lctr


        #endregion Members

        #endregion
    }
}
