/*
 * Links a SuperElement3DProperties object, taken from Data, to a dialog page with hole and window
 * check boxes, an orthotropic switch, three conductivity editors, a material selector and a fill
 * preview. OnInitDialogPage clears the hole flag, seeds the selector from props.Materials and then
 * hands over to the base page. UpdateDialogData copies values one way or the other and uses the
 * updatingDialogData flag to ignore calls made while the dialog is being filled. FillSelect takes
 * the first material in Materials, applies its conductivity and fill styles, then refreshes the
 * controls and the preview.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages {
	/// <summary>
	/// This CyUserDialogPage-derived dialog is used to define the
	/// properties for a SuperElement3D.
	/// </summary>
	public class SuperElement3DPage : CyUserDialogPage {
		#region constructor, dispose

		#region private member data


		/// <summary>
		/// Material selector seeded from props.Materials at index 0, or disabled when that list is
		/// empty.
		/// </summary>
		private Brivelin.CyAEC.Materials.AECMaterialSelectorExt corem;

		
		#endregion private member data

		#region methods
		/// <summary>
		/// Uses Materials[0] as an AECMaterial. If the list is empty or holds another type, the
		/// empty catch stops the method, and any property writes made before the failure stay in
		/// place.
		/// </summary>
		private void FillSelect(object sender, EventArgs e)
		{	
			try
			{
				SuperElement3DProperties props = Data as SuperElement3DProperties;
				if ( props == null )
					return;

				Brivelin.CyAEC.Materials.AECMaterial fillmat = props.Materials[ 0 ] as Brivelin.CyAEC.Materials.AECMaterial;

				// Selecting a material forces isotropic behaviour. Lambda itself is not written; a
				// non-orthotropic page shows LambdaMaterial in all three editors instead.
				props.IsOrthotropic = false;
				props.LambdaMaterial = fillmat.ThermalConductivity;
				props.LambdaY = fillmat.ThermalConductivity;
				props.LambdaZ = fillmat.ThermalConductivity;

				// The schematic fill goes to the page's own FillProps for the preview. The
				// material's FillStyle goes only to the first Filled2DProperties in
				// DialogDataObjects, because of the break.
				props.FillProps.CopyValuesFrom( fillmat.FillStyleSchematicRep );
				foreach ( object obj in props.DialogDataObjects )
				{
					if ( obj is Filled2DProperties )
					{
						((Filled2DProperties)obj).FillProps.CopyValuesFrom( fillmat.FillStyle );
						break;
					}
				}

				// Passing false pushes the new data into the controls. With a material
				// conductivity of 0.035 and orthotropic off, all three editors then show 0.035.
				UpdateDialogDataResult res = UpdateDialogData( false );

				this.FillPreview.FillProperties = props.FillProps;
				this.FillPreview.Refresh();
			}
			catch
			{}
		}

		/// <summary>
		/// Initializes the dialog controls with data from the SuperElement3DProperties object.
		/// </summary>
		/// <param name="sender">Sender of the event.</param>
		/// <param name="e">CyInitDialogEventArgs providing information about initialization of the dialog page.</param>
		protected override void OnInitDialogPage( object sender, CyInitDialogEventArgs e )
		{
            // Disabled before the Data check, so it stays disabled even when Data is not a
            // SuperElement3DProperties.
            this.numericEdit1.Enabled = false;

			SuperElement3DProperties props = Data as SuperElement3DProperties;

			if ( props == null )
				return;

			// custom props
			this.FillPreview.FillProperties = props.FillProps;

			// The chained assignment first sets props.IsHole to false, so every initialisation
			// discards a stored hole flag.
			this.ultraCheckEditor1.Checked = props.IsHole = false;

			if ( props.Materials.Count > 0 )
			{
				corem.InitializeSelection( props.Materials, 0 );
			}
			else
			{
				this.corem.Enabled = false;
			}

			base.OnInitDialogPage( sender, e );
		}

		/// <summary>
		/// Called whenever a non visual parameter of the FillPropertiesPreview control
		/// was changed. That is it was changed manually via the FillPropertieEditor.
		/// </summary>
		/// <param name="sender">Sender of the event.</param>
		/// <param name="e">PropertiesPreviewEventArgs providing information about the event.</param>
		private void FillPreview_NonVisualParamChanged( object sender, PropertiesPreviewEventArgs e )
		{
			base.OnNonVisualParamChanged (sender, e);
		}

			
		/// <summary>
		/// Updates the dialog controls with data from the SuperElement3DProperties object and vice versa.
		/// </summary>
		/// <param name="updateDialogData">false to fill the dialog from the data, true to read the data from the dialog.</param>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			try
			{
				// Returns Nothing while the dialog is being filled. Setting control values below
				// may raise change events that call back into this method.
				if(updatingDialogData)
					return UpdateDialogDataResult.Nothing;
				
				SuperElement3DProperties props = Data as SuperElement3DProperties;

				if(props == null)
					return UpdateDialogDataResult.Error;

				// results of initialization or updating dialog
				UpdateDialogDataResult result = UpdateDialogDataResult.Nothing;

				if(!updateDialogData) // update the dialog
				{
					// The flag is set only in this branch, because only writing to controls can
					// trigger those callbacks.
					updatingDialogData = true;

					this.ultraCheckEditor1.Checked = props.IsHole;
					this.ultraCheckEditor2.Checked = props.IsWindow4108;
					this.checkBox1.Checked = props.IsOrthotropic;

					if(props.IsOrthotropic) 
					{
						this.numericEdit1.Value = props.Lambda;
						this.numericEdit2.Value = props.LambdaY;
						this.numericEdit3.Value = props.LambdaZ;
					}
					else
					{
						this.numericEdit1.Value = props.LambdaMaterial;
						this.numericEdit2.Value = props.LambdaMaterial;
						this.numericEdit3.Value = props.LambdaMaterial;
					}
					result = UpdateDialogDataResult.Data2Dialog;
				}
				else // get the values from the dialog
				{
					props.IsHole = this.ultraCheckEditor1.Checked;
					props.IsWindow4108 = this.ultraCheckEditor2.Checked;
					props.IsOrthotropic = this.checkBox1.Checked;
 
					// With the box unchecked, the stored Lambda, LambdaY and LambdaZ are left
					// untouched and the editor contents are ignored.
					if(this.checkBox1.Checked) 
					{
						props.Lambda = this.numericEdit1.Value;
						props.LambdaY = this.numericEdit2.Value;
						props.LambdaZ = this.numericEdit3.Value;
			
					}

					result = UpdateDialogDataResult.Dialog2Data;
				}

                // Runs in both directions, so the editors are editable only while the element is
                // orthotropic.
                this.numericEdit1.Enabled = props.IsOrthotropic;
                this.numericEdit2.Enabled = props.IsOrthotropic;
                this.numericEdit3.Enabled = props.IsOrthotropic;		
				updatingDialogData = false;

				return result;
			}
			catch (Exception ex)
			{
				// Cleared here so that a failure partway through filling does not block every
				// later call.
				updatingDialogData = false;
				// On failure the log gets only the stack trace and the caller receives Error.
				CyUtil.Logging.Log( this, ex.StackTrace, CyUtil.LoggingType.Fatal );		
				return UpdateDialogDataResult.Error;
			}
		}
		
		

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && ( this.components != null ) )
			{
				this.components.Dispose();
			}
			base.Dispose( disposing );
		}

		#endregion methods

        #endregion

        #region Windows Forms Designer generated code
        /// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
        /// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SuperElement3DPage));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			this.elemProperties = new Infragistics.Win.Misc.UltraGroupBox();
			this.numericEdit2 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
			this.numericEdit3 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
			this.checkBox1 = new System.Windows.Forms.CheckBox();
			this.numericEdit1 = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
			this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
			this.ultraCheckEditor1 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
			this.FillPreview = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			this.ultraCheckEditor2 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			((System.ComponentModel.ISupportInitialize)(this.elemProperties)).BeginInit();
			this.elemProperties.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericEdit2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericEdit3)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericEdit1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
			this.ultraGroupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
			this.ultraGroupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// elemProperties
			// 
			this.elemProperties.Controls.Add(this.numericEdit2);
			this.elemProperties.Controls.Add(this.ultraLabel2);
			this.elemProperties.Controls.Add(this.numericEdit3);
			this.elemProperties.Controls.Add(this.ultraLabel4);
			this.elemProperties.Controls.Add(this.checkBox1);
			this.elemProperties.Controls.Add(this.numericEdit1);
			this.elemProperties.Controls.Add(this.ultraLabel3);
			resources.ApplyResources(this.elemProperties, "elemProperties");
			this.elemProperties.Name = "elemProperties";
			// 
			// numericEdit2
			// 
			this.numericEdit2.BackColor = System.Drawing.Color.Transparent;
			this.numericEdit2.DecimalPlaces = 3;
			this.numericEdit2.LabelWidth = 55;
			resources.ApplyResources(this.numericEdit2, "numericEdit2");
			this.numericEdit2.MaxValue = 500;
			this.numericEdit2.Name = "numericEdit2";
			this.numericEdit2.Value = 1;
			this.numericEdit2.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Lambda;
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
			// numericEdit3
			// 
			this.numericEdit3.BackColor = System.Drawing.Color.Transparent;
			this.numericEdit3.DecimalPlaces = 3;
			this.numericEdit3.LabelWidth = 55;
			resources.ApplyResources(this.numericEdit3, "numericEdit3");
			this.numericEdit3.MaxValue = 500;
			this.numericEdit3.Name = "numericEdit3";
			this.numericEdit3.Value = 1;
			this.numericEdit3.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Lambda;
			// 
			// ultraLabel4
			// 
			resources.ApplyResources(appearance2, "appearance2");
			resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
			appearance2.ForceApplyResources = "";
			this.ultraLabel4.Appearance = appearance2;
			resources.ApplyResources(this.ultraLabel4, "ultraLabel4");
			this.ultraLabel4.Name = "ultraLabel4";
			// 
			// checkBox1
			// 
			resources.ApplyResources(this.checkBox1, "checkBox1");
			this.checkBox1.Name = "checkBox1";
			this.checkBox1.UseVisualStyleBackColor = true;
			// 
			// numericEdit1
			// 
			this.numericEdit1.BackColor = System.Drawing.Color.Transparent;
			this.numericEdit1.DecimalPlaces = 3;
			this.numericEdit1.LabelWidth = 55;
			resources.ApplyResources(this.numericEdit1, "numericEdit1");
			this.numericEdit1.MaxValue = 500;
			this.numericEdit1.Name = "numericEdit1";
			this.numericEdit1.Value = 1;
			this.numericEdit1.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Lambda;
			// 
			// ultraLabel3
			// 
			resources.ApplyResources(appearance3, "appearance3");
			resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
			appearance3.ForceApplyResources = "";
			this.ultraLabel3.Appearance = appearance3;
			resources.ApplyResources(this.ultraLabel3, "ultraLabel3");
			this.ultraLabel3.Name = "ultraLabel3";
			// 
			// ultraGroupBox1
			// 
			this.ultraGroupBox1.Controls.Add(this.ultraCheckEditor1);
			resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
			this.ultraGroupBox1.Name = "ultraGroupBox1";
			// 
			// ultraCheckEditor1
			// 
			resources.ApplyResources(this.ultraCheckEditor1, "ultraCheckEditor1");
			this.ultraCheckEditor1.Name = "ultraCheckEditor1";
			// 
			// ultraGroupBox2
			// 
			this.ultraGroupBox2.Controls.Add(this.FillPreview);
			this.ultraGroupBox2.Controls.Add(this.ultraLabel1);
			resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
			this.ultraGroupBox2.Name = "ultraGroupBox2";
			// 
			// FillPreview
			// 
			this.FillPreview.Cursor = System.Windows.Forms.Cursors.Hand;
			this.FillPreview.FillProperties = null;
			resources.ApplyResources(this.FillPreview, "FillPreview");
			this.FillPreview.Name = "FillPreview";
			// 
			// ultraLabel1
			// 
			resources.ApplyResources(appearance4, "appearance4");
			resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
			appearance4.ForceApplyResources = "";
			this.ultraLabel1.Appearance = appearance4;
			resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
			this.ultraLabel1.Name = "ultraLabel1";
			// 
			// ultraCheckEditor2
			// 
			resources.ApplyResources(this.ultraCheckEditor2, "ultraCheckEditor2");
			this.ultraCheckEditor2.Name = "ultraCheckEditor2";
			// 
			// SuperElement3DPage
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ultraCheckEditor2);
			this.Controls.Add(this.ultraGroupBox2);
			this.Controls.Add(this.ultraGroupBox1);
			this.Controls.Add(this.elemProperties);
			this.Name = "SuperElement3DPage";
			((System.ComponentModel.ISupportInitialize)(this.elemProperties)).EndInit();
			this.elemProperties.ResumeLayout(false);
			this.elemProperties.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericEdit2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericEdit3)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericEdit1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
			this.ultraGroupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
			this.ultraGroupBox2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private System.ComponentModel.IContainer components;

		private Infragistics.Win.Misc.UltraGroupBox elemProperties;
		private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
		private Brivelin.CyGUI.Controls.NumericEditor numericEdit1;
		private Infragistics.Win.Misc.UltraLabel ultraLabel3;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ultraCheckEditor1;
		private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
		private Brivelin.CyGUI.Drawing.FillPropertiesPreview FillPreview;
		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ultraCheckEditor2;
		private System.Windows.Forms.CheckBox checkBox1;
		private Brivelin.CyGUI.Controls.NumericEditor numericEdit2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel2;
		private Brivelin.CyGUI.Controls.NumericEditor numericEdit3;
		private Infragistics.Win.Misc.UltraLabel ultraLabel4;
	}
}
