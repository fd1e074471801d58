using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Text;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages {
	/// <summary>
	/// This CyUserDialogPage-derived dialog is used to define the
	/// properties for a TemperatureLabel.
	/// </summary>
	public class TemperatureLabelPage : CyUserDialogPage {
		#region methods

		/// <summary>
		/// Updates the dialog controls with data from the TemperatureLabelProperties object and vice versa.
		/// </summary>
		/// <param name="updateDialogData">false to fill the dialog from the data, true to read the data from the dialog.</param>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			try
			{
				// Guards against re-entry while controls are being filled, since setting a control
				// value can trigger another update.
				if(updatingDialogData)
					return UpdateDialogDataResult.Nothing;
				
				TemperatureLabelProperties props = Data as TemperatureLabelProperties;

				if(props == null)
					return UpdateDialogDataResult.Error;

				// results of initialization or updating dialog
				UpdateDialogDataResult result = UpdateDialogDataResult.Nothing;

				if(!updateDialogData) // update the dialog
				{
					updatingDialogData = true;

					// The editor allows -999 to 999 with three decimals.
					this.numericEdit1.Value = props.Temperature;
					this.ultraCheckEditor1.Checked = props.AutoTemp;

					result = UpdateDialogDataResult.Data2Dialog;
				}
				else // get the values from the dialog
				{
					// Temperature is stored even when AutoTemp is checked.
					props.Temperature = this.numericEdit1.Value;
					props.AutoTemp = this.ultraCheckEditor1.Checked;

					result = UpdateDialogDataResult.Dialog2Data;
				}

				// The temperature editor is read-only while AutoTemp is set, in both directions.
				this.numericEdit1.Editable = !props.AutoTemp;

				updatingDialogData = false;

				return result;
			}
			catch (Exception ex)
			{
				// On failure the log gets only the stack trace and the caller receives Nothing
				// rather than Error.
				CyUtil.Logging.Log( this, ex.StackTrace, CyUtil.LoggingType.Fatal );		
				updatingDialogData = false;
				return UpdateDialogDataResult.Nothing;
			}
		}
		
		

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#endregion methods

		#region Windows Forms Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TemperatureLabelPage));
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			this.numericEdit1 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ultraCheckEditor1 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			((System.ComponentModel.ISupportInitialize)(this.numericEdit1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// ultraLabel1
			// 
			resources.ApplyResources(appearance2, "appearance2");
			resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
			appearance2.ForceApplyResources = "";
			this.ultraLabel1.Appearance = appearance2;
			resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
			this.ultraLabel1.Name = "ultraLabel1";
			// 
			// numericEdit1
			// 
			this.numericEdit1.BackColor = System.Drawing.Color.Transparent;
			this.numericEdit1.DecimalPlaces = 3;
			this.numericEdit1.LabelWidth = 40;
			resources.ApplyResources(this.numericEdit1, "numericEdit1");
			this.numericEdit1.MaxValue = 999;
			this.numericEdit1.MinValue = -999;
			this.numericEdit1.Name = "numericEdit1";
			this.numericEdit1.Value = 1;
			// 
			// ultraCheckEditor1
			// 
			resources.ApplyResources(this.ultraCheckEditor1, "ultraCheckEditor1");
			this.ultraCheckEditor1.Name = "ultraCheckEditor1";
			// 
			// TemperatureLabelPage
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ultraCheckEditor1);
			this.Controls.Add(this.numericEdit1);
			this.Controls.Add(this.ultraLabel1);
			this.Name = "TemperatureLabelPage";
			((System.ComponentModel.ISupportInitialize)(this.numericEdit1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion // Windows Form Generated Code



		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
		private Brivelin.CyGUI.Controls.NumericEditor numericEdit1;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ultraCheckEditor1;
	}
}
