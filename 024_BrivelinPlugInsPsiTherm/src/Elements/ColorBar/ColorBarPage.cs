/*
 * Shows and edits the size and label settings of a color bar. UpdateDialogData copies values
 * between five numeric editors and the ColorBarProperties object held in Data: called with false
 * it fills the editors from the properties, and with true it writes the editors back into the
 * properties. The updatingDialogData flag blocks re-entrant calls while values are being moved.
 * The constructor builds the controls through InitializeComponent, so the editors exist before any
 * data exchange.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Diagnostics;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex;
using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Utils;
using Infragistics.Win.Misc;

namespace Brivelin.PlugIns.PsiTherm.Elements.ColorBar
{
	/// <summary>
	/// Summary description for ColorBarPage.
	/// </summary>
	public class ColorBarPage : CyUserDialogPage
	{
		public ColorBarPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// InitializeComponent never assigns this container, so it can stay null; Dispose checks
		/// for that.
		/// </summary>
		private System.ComponentModel.IContainer  components;

		private NumericEditor	numWidth;
		private UltraLabel		ultraLabel1;
		private UltraGroupBox	grpHorizontal;
		private UltraLabel				lblHeight;
		private NumericEditor			numHeight;
		private UltraLabel					lblTextPosition;
		private NumericEditor			numTextHeight;
		private UltraLabel					lblTextHeight;
		private NumericEditor			numTextStepKelvin;
		private UltraLabel					lblStepKelvin;
		private UltraGroupBox			groupBox1;
		private UltraLabel				lblStepTxt;
		/// <summary>
		/// Whole-number editor with no decimals and a maximum of 20, whose value is stored as an
		/// int.
		/// </summary>
		private NumericEditor			numTextCntStepFlow;
		private UltraGroupBox			uVertical;
		private UltraGroupBox			uHorizontal;

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			try
			{
				// If the update comes from a dialog interaction of the user we must return now to avoid recursion.
				if (updatingDialogData) 
				{
					return UpdateDialogDataResult.Ignored;
				}

				// If Data is missing or of another type, this yields null and the method returns
				// Nothing without touching the editors.
				ColorBarProperties	properties = Data as ColorBarProperties;
				if (properties == null) 
				{
					return UpdateDialogDataResult.Nothing;
				}

				UpdateDialogDataResult	result	= UpdateDialogDataResult.Ignored;
				// Set before the editors or properties are touched, so any nested call that these
				// assignments trigger returns Ignored at the guard above.
				updatingDialogData = true;

				if (!updateDialogData) 
				{
					numWidth.Value			= properties.Width;
					numHeight.Value			= properties.Height;
					numTextHeight.Value		= properties.TextHeight;
					numTextStepKelvin.Value	= properties.TextStepKelvin;
					numTextCntStepFlow.Value= properties.TextCntStepFlow;
						
					result = UpdateDialogDataResult.Success; 
				} 
				else
				{
					properties.Width = numWidth.Value;		
					properties.Height = numHeight.Value;
					properties.TextHeight = numTextHeight.Value;
					properties.TextStepKelvin = numTextStepKelvin.Value;
					// The small offset keeps truncation from losing one: an editor value held as
					// 7.9999999 becomes 8.0000009 and casts to 8, not 7.
					properties.TextCntStepFlow = (int)(numTextCntStepFlow.Value+0.000001);
						
					// Finished is returned after a write-back into the properties, and Success
					// after a load into the editors.
					result = UpdateDialogDataResult.Finished;  
				}

				// If an assignment above throws, the catch block resets the flag instead.
				updatingDialogData = false;
				return result;
			}
			catch (Exception e)
			{
				updatingDialogData = false;
				// Any error is logged with its stack trace and reported as Ignored; properties
				// assigned before the failure keep their new values.
				Logging.Log(this, e.StackTrace, LoggingType.Error); return UpdateDialogDataResult.Ignored;
			}
		}


		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Vom Designer generierter Code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			this.numWidth = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			this.grpHorizontal = new Infragistics.Win.Misc.UltraGroupBox();
			this.lblHeight = new Infragistics.Win.Misc.UltraLabel();
			this.numHeight = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lblTextPosition = new Infragistics.Win.Misc.UltraLabel();
			this.numTextHeight = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lblTextHeight = new Infragistics.Win.Misc.UltraLabel();
			this.numTextStepKelvin = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lblStepKelvin = new Infragistics.Win.Misc.UltraLabel();
			this.uVertical = new Infragistics.Win.Misc.UltraGroupBox();
			this.uHorizontal = new Infragistics.Win.Misc.UltraGroupBox();
			this.numTextCntStepFlow = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lblStepTxt = new Infragistics.Win.Misc.UltraLabel();
			this.groupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
			((System.ComponentModel.ISupportInitialize)(this.numWidth)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.grpHorizontal)).BeginInit();
			this.grpHorizontal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numTextHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numTextStepKelvin)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.uVertical)).BeginInit();
			this.uVertical.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.uHorizontal)).BeginInit();
			this.uHorizontal.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numTextCntStepFlow)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.groupBox1)).BeginInit();
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// numWidth
			// 
			this.numWidth.BackColor = System.Drawing.Color.Transparent;
			this.numWidth.DecimalPlaces = 3;
			this.numWidth.LabelWidth = 50;
			this.numWidth.Location = new System.Drawing.Point(135, 20);
			this.numWidth.MaxValue = 500;
			this.numWidth.Name = "numWidth";
			this.numWidth.Size = new System.Drawing.Size(118, 21);
			this.numWidth.TabIndex = 20;
			this.numWidth.Value = 1;
			this.numWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Width;
			// 
			// ultraLabel1
			// 
			appearance1.TextVAlignAsString = "Middle";
			this.ultraLabel1.Appearance = appearance1;
			this.ultraLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ultraLabel1.Location = new System.Drawing.Point(11, 19);
			this.ultraLabel1.Name = "ultraLabel1";
			this.ultraLabel1.Size = new System.Drawing.Size(112, 23);
			this.ultraLabel1.TabIndex = 19;
			this.ultraLabel1.Text = "Width:";
			// 
			// grpHorizontal
			// 
			this.grpHorizontal.Controls.Add(this.lblHeight);
			this.grpHorizontal.Controls.Add(this.numHeight);
			this.grpHorizontal.Controls.Add(this.ultraLabel1);
			this.grpHorizontal.Controls.Add(this.numWidth);
			this.grpHorizontal.Location = new System.Drawing.Point(7, 1);
			this.grpHorizontal.Name = "grpHorizontal";
			this.grpHorizontal.Size = new System.Drawing.Size(261, 82);
			this.grpHorizontal.TabIndex = 19;
			this.grpHorizontal.Text = "Dimensions [m]";
			// 
			// lblHeight
			// 
			appearance2.TextVAlignAsString = "Middle";
			this.lblHeight.Appearance = appearance2;
			this.lblHeight.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lblHeight.Location = new System.Drawing.Point(11, 48);
			this.lblHeight.Name = "lblHeight";
			this.lblHeight.Size = new System.Drawing.Size(112, 23);
			this.lblHeight.TabIndex = 21;
			this.lblHeight.Text = "Height:";
			// 
			// numHeight
			// 
			this.numHeight.BackColor = System.Drawing.Color.Transparent;
			this.numHeight.DecimalPlaces = 3;
			this.numHeight.LabelWidth = 50;
			this.numHeight.Location = new System.Drawing.Point(135, 49);
			this.numHeight.MaxValue = 500;
			this.numHeight.Name = "numHeight";
			this.numHeight.Size = new System.Drawing.Size(118, 21);
			this.numHeight.TabIndex = 22;
			this.numHeight.Value = 1;
			this.numHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Width;
			// 
			// lblTextPosition
			// 
			appearance3.BackColor = System.Drawing.Color.Transparent;
			appearance3.TextVAlignAsString = "Middle";
			this.lblTextPosition.Appearance = appearance3;
			this.lblTextPosition.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lblTextPosition.Location = new System.Drawing.Point(11, 20);
			this.lblTextPosition.Name = "lblTextPosition";
			this.lblTextPosition.Size = new System.Drawing.Size(112, 20);
			this.lblTextPosition.TabIndex = 22;
			this.lblTextPosition.Text = "Text height:";
			// 
			// numTextHeight
			// 
			this.numTextHeight.BackColor = System.Drawing.Color.Transparent;
			this.numTextHeight.DecimalPlaces = 3;
			this.numTextHeight.LabelWidth = 50;
			this.numTextHeight.Location = new System.Drawing.Point(135, 18);
			this.numTextHeight.MaxValue = 500;
			this.numTextHeight.Name = "numTextHeight";
			this.numTextHeight.Size = new System.Drawing.Size(118, 21);
			this.numTextHeight.TabIndex = 23;
			this.numTextHeight.Value = 1;
			this.numTextHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Width;
			// 
			// lblTextHeight
			// 
			appearance4.TextVAlignAsString = "Middle";
			this.lblTextHeight.Appearance = appearance4;
			this.lblTextHeight.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lblTextHeight.Location = new System.Drawing.Point(199, 18);
			this.lblTextHeight.Name = "lblTextHeight";
			this.lblTextHeight.Size = new System.Drawing.Size(28, 23);
			this.lblTextHeight.TabIndex = 25;
			this.lblTextHeight.Text = "[m]";
			// 
			// numTextStepKelvin
			// 
			this.numTextStepKelvin.BackColor = System.Drawing.Color.Transparent;
			this.numTextStepKelvin.DecimalPlaces = 2;
			this.numTextStepKelvin.LabelWidth = 40;
			this.numTextStepKelvin.Location = new System.Drawing.Point(129, 19);
			this.numTextStepKelvin.MaxValue = 1000;
			this.numTextStepKelvin.Name = "numTextStepKelvin";
			this.numTextStepKelvin.Size = new System.Drawing.Size(64, 21);
			this.numTextStepKelvin.TabIndex = 26;
			this.numTextStepKelvin.Value = 1;
			// 
			// lblStepKelvin
			// 
			appearance5.TextVAlignAsString = "Middle";
			this.lblStepKelvin.Appearance = appearance5;
			this.lblStepKelvin.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lblStepKelvin.Location = new System.Drawing.Point(16, 20);
			this.lblStepKelvin.Name = "lblStepKelvin";
			this.lblStepKelvin.Size = new System.Drawing.Size(102, 21);
			this.lblStepKelvin.TabIndex = 24;
			this.lblStepKelvin.Text = "Stepsize Temp.:";
			// 
			// uVertical
			// 
			this.uVertical.Controls.Add(this.uHorizontal);
			this.uVertical.Controls.Add(this.groupBox1);
			this.uVertical.Controls.Add(this.lblTextPosition);
			this.uVertical.Controls.Add(this.numTextHeight);
			this.uVertical.Location = new System.Drawing.Point(7, 89);
			this.uVertical.Name = "uVertical";
			this.uVertical.Size = new System.Drawing.Size(261, 163);
			this.uVertical.TabIndex = 23;
			this.uVertical.Text = "Text [m]";
			// 
			// uHorizontal
			// 
			this.uHorizontal.Controls.Add(this.numTextCntStepFlow);
			this.uHorizontal.Controls.Add(this.lblStepTxt);
			this.uHorizontal.Location = new System.Drawing.Point(6, 103);
			this.uHorizontal.Name = "uHorizontal";
			this.uHorizontal.Size = new System.Drawing.Size(247, 54);
			this.uHorizontal.TabIndex = 28;
			this.uHorizontal.Text = "Text";
			// 
			// numTextCntStepFlow
			// 
			this.numTextCntStepFlow.BackColor = System.Drawing.Color.Transparent;
			this.numTextCntStepFlow.DecimalPlaces = 0;
			this.numTextCntStepFlow.LabelWidth = 40;
			this.numTextCntStepFlow.Location = new System.Drawing.Point(129, 19);
			this.numTextCntStepFlow.MaxValue = 20;
			this.numTextCntStepFlow.Name = "numTextCntStepFlow";
			this.numTextCntStepFlow.Size = new System.Drawing.Size(64, 21);
			this.numTextCntStepFlow.TabIndex = 26;
			this.numTextCntStepFlow.Value = 1;
			// 
			// lblStepTxt
			// 
			appearance6.TextVAlignAsString = "Middle";
			this.lblStepTxt.Appearance = appearance6;
			this.lblStepTxt.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lblStepTxt.Location = new System.Drawing.Point(15, 19);
			this.lblStepTxt.Name = "lblStepTxt";
			this.lblStepTxt.Size = new System.Drawing.Size(102, 21);
			this.lblStepTxt.TabIndex = 24;
			this.lblStepTxt.Text = "Step:";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.numTextStepKelvin);
			this.groupBox1.Controls.Add(this.lblStepKelvin);
			this.groupBox1.Controls.Add(this.lblTextHeight);
			this.groupBox1.Location = new System.Drawing.Point(6, 46);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(247, 51);
			this.groupBox1.TabIndex = 27;
			this.groupBox1.Text = "Temperature";
			// 
			// ColorBarPage
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6, 13);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.uVertical);
			this.Controls.Add(this.grpHorizontal);
			this.Name = "ColorBarPage";
			this.Size = new System.Drawing.Size(274, 262);
			((System.ComponentModel.ISupportInitialize)(this.numWidth)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.grpHorizontal)).EndInit();
			this.grpHorizontal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.numHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numTextHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numTextStepKelvin)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.uVertical)).EndInit();
			this.uVertical.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.uHorizontal)).EndInit();
			this.uHorizontal.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.numTextCntStepFlow)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.groupBox1)).EndInit();
			this.groupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
