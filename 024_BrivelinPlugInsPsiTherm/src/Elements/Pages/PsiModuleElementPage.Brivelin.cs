using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win.Misc;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
	public partial class PsiModuleElementPage : CyUserDialogPage
	{
		#region Attributes

		#region Design
		private IContainer components;
		private NumericEditor L_mod;
		private UltraLabel moduleDepthLabel;
		private UltraLabel moduleDepthUnitLabel;
		private UltraLabel windowWidthLabel;
		private NumericEditor L_mod_window;
		private UltraLabel descriptionLabel;
		private TextBox descriptionTextBox;
		private NumericEditor _2d_troughs_L_Gl__Tw;
		private UltraLabel _2d_L_Gl_Raum;
		private ToolTip toolTip1;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor isAttach;
		private TextBox Msg;
		private UltraLabel ultraLabel1;
		#endregion

		#endregion

		#region Constructors

		public PsiModuleElementPage()
		{
			InitializeComponent();
		}

		public PsiModuleElementPage(bool editableModWindow)
			:
			this()
		{
			L_mod_window.Editable = editableModWindow;
			L_mod.Editable = editableModWindow;
		}

		#endregion

		#region Methods

		#region Protected

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			try
			{
				if (updatingDialogData)
				{
					return UpdateDialogDataResult.DataNotUpdated;
				}
				PsiModuleProperties moduleProps = Data as PsiModuleProperties;
				if (moduleProps == null)
				{
					return UpdateDialogDataResult.InvalidDataSource;
				}

				UpdateDialogDataResult result = UpdateDialogDataResult.DataNotUpdated;
				if (updateDialogData == false)
				{
					updatingDialogData = true;
					Msg.Text = moduleProps.Name;


					descriptionTextBox.Text = moduleProps.Description;
					L_mod_window.Value = moduleProps.L_mod_window;
					L_mod.Value = moduleProps.L2D_mod_window;
					_2d_troughs_L_Gl__Tw.Value = moduleProps.L_x;
					isAttach.Checked = moduleProps.IsAttachment;
					result = UpdateDialogDataResult.DialogDataUpdated;
				}
				else
				{
					moduleProps.Name = Msg.Text;
					moduleProps.Description = descriptionTextBox.Text;
					moduleProps.L_mod_window = L_mod_window.Value;
					moduleProps.L2D_mod_window = L_mod.Value;
					moduleProps.L_x = _2d_troughs_L_Gl__Tw.Value;
					moduleProps.IsAttachment = isAttach.Checked;
					result = UpdateDialogDataResult.ModelDataUpdated;
				}
				updatingDialogData = false;
				return result;
			}
			catch (Exception ex)
			{
				updatingDialogData = false;
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return UpdateDialogDataResult.DataNotUpdated;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if ((disposing) && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Private

		#region Design
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			this.L_mod = new Brivelin.CyGUI.Controls.NumericEditor();
			this.moduleDepthLabel = new Infragistics.Win.Misc.UltraLabel();
			this.moduleDepthUnitLabel = new Infragistics.Win.Misc.UltraLabel();
			this.windowWidthLabel = new Infragistics.Win.Misc.UltraLabel();
			this.L_mod_window = new Brivelin.CyGUI.Controls.NumericEditor();
			this.descriptionLabel = new Infragistics.Win.Misc.UltraLabel();
			this.descriptionTextBox = new System.Windows.Forms.TextBox();
			this._2d_troughs_L_Gl__Tw = new Brivelin.CyGUI.Controls.NumericEditor();
			this._2d_L_Gl_Raum = new Infragistics.Win.Misc.UltraLabel();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.isAttach = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.Msg = new System.Windows.Forms.TextBox();
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			((System.ComponentModel.ISupportInitialize)(this.L_mod)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.L_mod_window)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._2d_troughs_L_Gl__Tw)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.isAttach)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// L_mod
			// 
			this.L_mod.BackColor = System.Drawing.Color.Transparent;
			this.L_mod.DecimalPlaces = 3;
			this.L_mod.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.L_mod.LabelWidth = 40;
			this.L_mod.Location = new System.Drawing.Point(130, 71);
			this.L_mod.MaxValue = 999;
			this.L_mod.MinValue = -999;
			this.L_mod.Name = "L_mod";
			this.L_mod.Size = new System.Drawing.Size(50, 21);
			this.L_mod.TabIndex = 20;
			this.toolTip1.SetToolTip(this.L_mod, "Modul-Tiefe [m]");
			this.L_mod.Value = 1;
			// 
			// moduleDepthLabel
			// 
			appearance1.TextHAlignAsString = "Left";
			appearance1.TextVAlignAsString = "Middle";
			this.moduleDepthLabel.Appearance = appearance1;
			this.moduleDepthLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.moduleDepthLabel.Location = new System.Drawing.Point(12, 71);
			this.moduleDepthLabel.Name = "G";
			this.moduleDepthLabel.Size = new System.Drawing.Size(112, 21);
			this.moduleDepthLabel.TabIndex = 19;
			this.moduleDepthLabel.Text = "Tiefe Modul:";
			// 
			// moduleDepthUnitLabel
			// 
			appearance2.TextHAlignAsString = "Left";
			appearance2.TextVAlignAsString = "Middle";
			this.moduleDepthUnitLabel.Appearance = appearance2;
			this.moduleDepthUnitLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.moduleDepthUnitLabel.Location = new System.Drawing.Point(186, 71);
			this.moduleDepthUnitLabel.Name = "I";
			this.moduleDepthUnitLabel.Size = new System.Drawing.Size(75, 21);
			this.moduleDepthUnitLabel.TabIndex = 21;
			this.moduleDepthUnitLabel.Text = "m";
			// 
			// windowWidthLabel
			// 
			appearance3.TextHAlignAsString = "Left";
			appearance3.TextVAlignAsString = "Middle";
			this.windowWidthLabel.Appearance = appearance3;
			this.windowWidthLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.windowWidthLabel.Location = new System.Drawing.Point(12, 98);
			this.windowWidthLabel.Name = "J";
			this.windowWidthLabel.Size = new System.Drawing.Size(112, 21);
			this.windowWidthLabel.TabIndex = 22;
			this.windowWidthLabel.Text = "Breite Fenster:";
			// 
			// L_mod_window
			// 
			this.L_mod_window.BackColor = System.Drawing.Color.Transparent;
			this.L_mod_window.LabelWidth = 40;
			this.L_mod_window.Location = new System.Drawing.Point(130, 98);
			this.L_mod_window.MaxValue = 10000000;
			this.L_mod_window.Name = "L_mod_window";
			this.L_mod_window.Size = new System.Drawing.Size(93, 21);
			this.L_mod_window.TabIndex = 23;
			this.toolTip1.SetToolTip(this.L_mod_window, "Breite Modul-Fenster [m]");
			this.L_mod_window.Value = 1;
			this.L_mod_window.ValueType = Brivelin.CyGUI.Controls.NumericValueType.ReadOnly;
			// 
			// descriptionLabel
			// 
			appearance4.TextHAlignAsString = "Left";
			appearance4.TextVAlignAsString = "Middle";
			this.descriptionLabel.Appearance = appearance4;
			this.descriptionLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.descriptionLabel.Location = new System.Drawing.Point(12, 35);
			this.descriptionLabel.Name = "E";
			this.descriptionLabel.Size = new System.Drawing.Size(112, 21);
			this.descriptionLabel.TabIndex = 24;
			this.descriptionLabel.Text = "Bemerkung:";
			// 
			// descriptionTextBox
			// 
			this.descriptionTextBox.Location = new System.Drawing.Point(130, 36);
			this.descriptionTextBox.Name = "Name";
			this.descriptionTextBox.Size = new System.Drawing.Size(185, 20);
			this.descriptionTextBox.TabIndex = 25;
			// 
			// _2d_troughs_L_Gl__Tw
			// 
			this._2d_troughs_L_Gl__Tw.BackColor = System.Drawing.Color.Transparent;
			this._2d_troughs_L_Gl__Tw.LabelWidth = 40;
			this._2d_troughs_L_Gl__Tw.Location = new System.Drawing.Point(130, 125);
			this._2d_troughs_L_Gl__Tw.MaxValue = 10000000;
			this._2d_troughs_L_Gl__Tw.Name = "_2d_troughs_L_Gl__Tw";
			this._2d_troughs_L_Gl__Tw.Size = new System.Drawing.Size(93, 21);
			this._2d_troughs_L_Gl__Tw.TabIndex = 27;
			this.toolTip1.SetToolTip(this._2d_troughs_L_Gl__Tw, "Länge des Gleitwegs Uni2D Modul");
			this._2d_troughs_L_Gl__Tw.Value = 1;
			this._2d_troughs_L_Gl__Tw.ValueType = Brivelin.CyGUI.Controls.NumericValueType.ReadOnly;
			// 
			// _2d_L_Gl_Raum
			// 
			appearance5.TextHAlignAsString = "Left";
			appearance5.TextVAlignAsString = "Middle";
			this._2d_L_Gl_Raum.Appearance = appearance5;
			this._2d_L_Gl_Raum.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this._2d_L_Gl_Raum.Location = new System.Drawing.Point(12, 125);
			this._2d_L_Gl_Raum.Name = "_2d_L_Gl_Raum";
			this._2d_L_Gl_Raum.Size = new System.Drawing.Size(112, 21);
			this._2d_L_Gl_Raum.TabIndex = 26;
			this._2d_L_Gl_Raum.Text = "L_Gl Raum(2d):";
			// 
			// isAttach
			// 
			this.isAttach.Location = new System.Drawing.Point(12, 152);
			this.isAttach.Name = "isAttach";
			this.isAttach.Size = new System.Drawing.Size(274, 20);
			this.isAttach.TabIndex = 107;
			this.isAttach.Text = "Es handelt sich um einen Anbau-Modul";
			// 
			// Msg
			// 
			this.Msg.Location = new System.Drawing.Point(130, 9);
			this.Msg.Name = "Msg";
			this.Msg.Size = new System.Drawing.Size(67, 20);
			this.Msg.TabIndex = 109;
			// 
			// ultraLabel1
			// 
			appearance6.TextHAlignAsString = "Left";
			appearance6.TextVAlignAsString = "Middle";
			this.ultraLabel1.Appearance = appearance6;
			this.ultraLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ultraLabel1.Location = new System.Drawing.Point(12, 8);
			this.ultraLabel1.Name = "ultraLabel1";
			this.ultraLabel1.Size = new System.Drawing.Size(112, 21);
			this.ultraLabel1.TabIndex = 108;
			this.ultraLabel1.Text = "Name Modul:";
			// 
			// PsiModuleElementPage
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.Msg);
			this.Controls.Add(this.ultraLabel1);
			this.Controls.Add(this.isAttach);
			this.Controls.Add(this._2d_troughs_L_Gl__Tw);
			this.Controls.Add(this._2d_L_Gl_Raum);
			this.Controls.Add(this.descriptionTextBox);
			this.Controls.Add(this.descriptionLabel);
			this.Controls.Add(this.L_mod_window);
			this.Controls.Add(this.windowWidthLabel);
			this.Controls.Add(this.moduleDepthUnitLabel);
			this.Controls.Add(this.L_mod);
			this.Controls.Add(this.moduleDepthLabel);
			this.Name = "PsiModuleElementPage";
			this.Size = new System.Drawing.Size(326, 186);
			((System.ComponentModel.ISupportInitialize)(this.L_mod)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.L_mod_window)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._2d_troughs_L_Gl__Tw)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.isAttach)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		#endregion

		#endregion

	}
}
