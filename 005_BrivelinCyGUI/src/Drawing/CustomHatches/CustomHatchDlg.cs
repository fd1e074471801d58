/*
 * Shows one CustomHatch in a dialog that has five tabs, each holding a CustomHatchLayerCrtl, plus
 * a name box, a checkbox and a preview picture. Any edit in a layer control, the name box or the
 * checkbox, and any tab switch, calls UpdateDialogData(true). That call copies each control's
 * design into slots 0 to 4 of the hatch's design list, copies the name, and then redraws the
 * preview. The hatch passed to the constructor is edited in place and returned by CHatch. The
 * inherited updatingDialogData flag stops nested change events from starting a second copy.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
	public class CustomHatchDlg : CyDialog
	{
		#region === Fields ============================================================================

		/// <summary>
		/// Holds the caller's hatch; edits are written straight into this object, which CHatch
		/// returns.
		/// </summary>
		private CustomHatch _cHatch;  // data
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.UltraWinTabControl.UltraTabControl tabCtrl;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl _tbPageDesign;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl _tbPage90;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl _tbPage180;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl _tbPage270;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl _tbPage360;
		private CustomHatchLayerCrtl crtl_d;
		private CustomHatchLayerCrtl crtl_90;
		private CustomHatchLayerCrtl crtl_180;
		private CustomHatchLayerCrtl crtl_270;
		private Infragistics.Win.Misc.UltraGroupBox grpPreview;
		private Infragistics.Win.Misc.UltraLabel lblName;
		private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkEnabled;
		private PictureBox picBox1;
		private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
		internal CustomHatchLayerCrtl crtlTemplate;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor tbxName;

		#endregion
		#region === Constructor ==========================================================================

		public CustomHatchDlg(CustomHatch cHatch)
		{
			_cHatch = cHatch;
			InitializeComponent();

			// Handlers are attached after InitializeComponent because the controls exist only from
			// then on, and the designer's own property assignments then do not trigger updates.
			this.crtlTemplate.ValueChanged += OnDialogChanged;
			this.crtl_d.ValueChanged += OnDialogChanged;
			this.crtl_90.ValueChanged += OnDialogChanged;
			this.crtl_180.ValueChanged += OnDialogChanged;
			this.crtl_270.ValueChanged += OnDialogChanged;
			this.tbxName.ValueChanged += OnDialogChanged;
			this.chkEnabled.CheckedChanged += OnDialogChanged;
			// Switching tabs changes which design the preview draws when the checkbox is cleared.
			tabCtrl.ActiveTabChanged += tabCtrl_TabIndexChanged;

			InitializeControls();
		}

        private void tabCtrl_TabIndexChanged(Object sender, Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs e)
        {
            UpdateDialogData(true);
		}

		#endregion
		#region === Methodes ==========================================================================

		protected override void OnDialogChanged(object sender, EventArgs e)
		{
			UpdateDialogData(true);
		}

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			try
			{
				// Re-entry guard: a change event raised while the controls are being read or
				// filled returns here without touching the hatch.
				if (updatingDialogData)
					return UpdateDialogDataResult.NoOperation;
				// Checked before the flag is set, so a missing hatch leaves the flag false.
				if (_cHatch == null)
					return UpdateDialogDataResult.DataTypeInvalid;
				updatingDialogData = true;
				UpdateDialogDataResult result;
				if (updateDialogData)
				{
					// Slot i pairs with the control on the i-th tab, in the order crtlTemplate,
					// crtl_d, crtl_90, crtl_180, crtl_270; each getter returns the object the
					// control holds, so the list receives that same reference.
					_cHatch.CHatchDesignList[0] = this.crtlTemplate.CHatchDesign;
					_cHatch.CHatchDesignList[1] = this.crtl_d.CHatchDesign;
					_cHatch.CHatchDesignList[2] = this.crtl_90.CHatchDesign;
					_cHatch.CHatchDesignList[3] = this.crtl_180.CHatchDesign;
					_cHatch.CHatchDesignList[4] = this.crtl_270.CHatchDesign;
					_cHatch.Name = this.tbxName.Text;
					result = UpdateDialogDataResult.DataValidated;
				}
				else
				{
					if (_cHatch != null)
					{
						this.crtlTemplate.CHatchDesign = _cHatch.CHatchDesignList[0];
						this.crtl_d.CHatchDesign = _cHatch.CHatchDesignList[1];
						this.crtl_90.CHatchDesign = _cHatch.CHatchDesignList[2];
						this.crtl_180.CHatchDesign = _cHatch.CHatchDesignList[3];
						this.crtl_270.CHatchDesign = _cHatch.CHatchDesignList[4];
						this.tbxName.Text = _cHatch.Name;
					}
					result = UpdateDialogDataResult.DialogUpdated;
				}
				// Runs in both directions, so the preview follows every write and every load.
				UpdatePreview();
				updatingDialogData = false;
				return result;
			}
			catch (Exception ex)
			{
				// Only the stack trace is logged, and the caller sees NoOperation, the same result
				// as for a re-entrant call.
				Logging.Log(this, ex.StackTrace);
				return UpdateDialogDataResult.NoOperation;
			}
		}

		internal CustomHatch CHatch
		{
			get { return _cHatch; }
		}

		#endregion
		#region === Private Methodes ================================================================

		private void InitializeControls()
		{
		}

		private void Initialise()
		{
			try
			{
				this.tbxName.Clear();
				this.tbxName.Text = _cHatch.Name;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
			}
		}

		private void UpdatePreview()
		{
			try
			{
				// A fresh bitmap the size of the picture box is drawn each time; a zero-sized box
				// makes the Bitmap constructor throw ArgumentException, which the catch below
				// logs.
				Bitmap bitmap = new Bitmap(picBox1.Width, picBox1.Height);
				picBox1.Image = bitmap;
				CustomHatchDesign cHatchDesign = null;
				// The checkbox starts checked, so by default null is passed; when it is cleared,
				// the design on the active tab is drawn instead, or null if no tab is active.
				if (!this.chkEnabled.Checked)
					cHatchDesign = GetActualTabCustomHatchDesign();
				_cHatch.DrawCustomHatch(bitmap, cHatchDesign);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
			}
		}

		/// <summary>
		/// Walks the tab pages and returns the design of the first layer control found on the
		/// active page, or null.
		/// </summary>
		private CustomHatchDesign GetActualTabCustomHatchDesign()
		{
			CustomHatchDesign cHatchDesign = null;
			foreach (Infragistics.Win.UltraWinTabControl.UltraTabPageControl tpg in tabCtrl.Controls)
			{
				if (TabPageHasCustomHatchDesign(tpg, ref cHatchDesign))
					return cHatchDesign;
			}
			return null;
		}

		/// <summary>
		/// Sets cHatchDesign and returns true only for an active page that has a
		/// CustomHatchLayerCrtl child; the first such child wins.
		/// </summary>
		private bool TabPageHasCustomHatchDesign(Infragistics.Win.UltraWinTabControl.UltraTabPageControl tpg, ref CustomHatchDesign cHatchDesign)
		{
			if (tpg.Tab != null)
				if (tpg.Tab.Active)
					foreach (Control control in tpg.Controls)
						if (control is CustomHatchLayerCrtl)
						{
							CustomHatchLayerCrtl chLayerDesignCrtl = control as CustomHatchLayerCrtl;
							cHatchDesign = chLayerDesignCrtl.CHatchDesign;
							return true;
						}
			return false;
		}

		#endregion
		#region === Designer generated code ============================================================

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomHatchDlg));
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab4 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab5 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			this._tbPageDesign = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.crtlTemplate = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLayerCrtl();
			this._tbPage90 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.crtl_d = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLayerCrtl();
			this._tbPage180 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.crtl_90 = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLayerCrtl();
			this._tbPage270 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.crtl_180 = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLayerCrtl();
			this._tbPage360 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.crtl_270 = new Brivelin.CyGUI.Drawing.CustomHatches.CustomHatchLayerCrtl();
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
			this.tbxName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.tabCtrl = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
			this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
			this.lblName = new Infragistics.Win.Misc.UltraLabel();
			this.chkEnabled = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.grpPreview = new Infragistics.Win.Misc.UltraGroupBox();
			this.picBox1 = new System.Windows.Forms.PictureBox();
			this._tbPageDesign.SuspendLayout();
			this._tbPage90.SuspendLayout();
			this._tbPage180.SuspendLayout();
			this._tbPage270.SuspendLayout();
			this._tbPage360.SuspendLayout();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
			this.ultraGroupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tbxName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tabCtrl)).BeginInit();
			this.tabCtrl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.chkEnabled)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.grpPreview)).BeginInit();
			this.grpPreview.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.picBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// _tbPageDesign
			// 
			this._tbPageDesign.Controls.Add(this.crtlTemplate);
			resources.ApplyResources(this._tbPageDesign, "_tbPageDesign");
			this._tbPageDesign.Name = "_tbPageDesign";
			// 
			// ucHatchLayerDesign_TSE
			// 
			this.crtlTemplate.CHatchDesign = null;
			resources.ApplyResources(this.crtlTemplate, "ucHatchLayerDesign_TSE");
			this.crtlTemplate.Name = "ucHatchLayerDesign_TSE";
			// 
			// _tbPage90
			// 
			this._tbPage90.Controls.Add(this.crtl_d);
			resources.ApplyResources(this._tbPage90, "_tbPage90");
			this._tbPage90.Name = "_tbPage90";
			// 
			// ucHatchLayerDesign_d
			// 
			this.crtl_d.CHatchDesign = null;
			resources.ApplyResources(this.crtl_d, "ucHatchLayerDesign_d");
			this.crtl_d.Name = "ucHatchLayerDesign_d";
			// 
			// _tbPage180
			// 
			this._tbPage180.Controls.Add(this.crtl_90);
			resources.ApplyResources(this._tbPage180, "_tbPage180");
			this._tbPage180.Name = "_tbPage180";
			// 
			// ucHatchLayerDesign_90
			// 
			this.crtl_90.CHatchDesign = null;
			resources.ApplyResources(this.crtl_90, "ucHatchLayerDesign_90");
			this.crtl_90.Name = "ucHatchLayerDesign_90";
			// 
			// _tbPage270
			// 
			this._tbPage270.Controls.Add(this.crtl_180);
			resources.ApplyResources(this._tbPage270, "_tbPage270");
			this._tbPage270.Name = "_tbPage270";
			// 
			// ucHatchLayerDesign_180
			// 
			this.crtl_180.CHatchDesign = null;
			resources.ApplyResources(this.crtl_180, "ucHatchLayerDesign_180");
			this.crtl_180.Name = "ucHatchLayerDesign_180";
			// 
			// _tbPage360
			// 
			this._tbPage360.Controls.Add(this.crtl_270);
			resources.ApplyResources(this._tbPage360, "_tbPage360");
			this._tbPage360.Name = "_tbPage360";
			// 
			// ucHatchLayerDesign_270
			// 
			this.crtl_270.CHatchDesign = null;
			resources.ApplyResources(this.crtl_270, "ucHatchLayerDesign_270");
			this.crtl_270.Name = "ucHatchLayerDesign_270";
			// 
			// splitContainer1
			// 
			resources.ApplyResources(this.splitContainer1, "splitContainer1");
			this.splitContainer1.Name = "splitContainer1";
			// 
			// splitContainer1.Panel1
			// 
			this.splitContainer1.Panel1.Controls.Add(this.ultraGroupBox2);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.chkEnabled);
			this.splitContainer1.Panel2.Controls.Add(this.grpPreview);
			// 
			// ultraGroupBox2
			// 
			this.ultraGroupBox2.Controls.Add(this.tbxName);
			this.ultraGroupBox2.Controls.Add(this.tabCtrl);
			this.ultraGroupBox2.Controls.Add(this.lblName);
			resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
			this.ultraGroupBox2.Name = "ultraGroupBox2";
			// 
			// tbxName
			// 
			resources.ApplyResources(this.tbxName, "tbxName");
			this.tbxName.Name = "tbxName";
			// 
			// tabCtrl
			// 
			this.tabCtrl.Controls.Add(this.ultraTabSharedControlsPage1);
			this.tabCtrl.Controls.Add(this._tbPageDesign);
			this.tabCtrl.Controls.Add(this._tbPage90);
			this.tabCtrl.Controls.Add(this._tbPage180);
			this.tabCtrl.Controls.Add(this._tbPage270);
			this.tabCtrl.Controls.Add(this._tbPage360);
			resources.ApplyResources(this.tabCtrl, "tabCtrl");
			this.tabCtrl.Name = "tabCtrl";
			this.tabCtrl.SharedControlsPage = this.ultraTabSharedControlsPage1;
			this.tabCtrl.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Office2007Ribbon;
			ultraTab1.TabPage = this._tbPageDesign;
			resources.ApplyResources(ultraTab1, "ultraTab1");
			ultraTab1.ForceApplyResources = "";
			ultraTab2.TabPage = this._tbPage90;
			resources.ApplyResources(ultraTab2, "ultraTab2");
			ultraTab2.ForceApplyResources = "";
			ultraTab3.TabPage = this._tbPage180;
			resources.ApplyResources(ultraTab3, "ultraTab3");
			ultraTab3.ForceApplyResources = "";
			ultraTab4.TabPage = this._tbPage270;
			resources.ApplyResources(ultraTab4, "ultraTab4");
			ultraTab4.ForceApplyResources = "";
			ultraTab5.TabPage = this._tbPage360;
			resources.ApplyResources(ultraTab5, "ultraTab5");
			ultraTab5.ForceApplyResources = "";
			this.tabCtrl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4,
            ultraTab5});
			// 
			// ultraTabSharedControlsPage1
			// 
			resources.ApplyResources(this.ultraTabSharedControlsPage1, "ultraTabSharedControlsPage1");
			this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
			// 
			// lblName
			// 
			resources.ApplyResources(this.lblName, "lblName");
			this.lblName.Name = "lblName";
			// 
			// chkEnabled
			// 
			resources.ApplyResources(this.chkEnabled, "chkEnabled");
			this.chkEnabled.Checked = true;
			this.chkEnabled.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkEnabled.Name = "chkEnabled";
			// 
			// grpPreview
			// 
			resources.ApplyResources(this.grpPreview, "grpPreview");
			this.grpPreview.Controls.Add(this.picBox1);
			this.grpPreview.Name = "grpPreview";
			// 
			// picBox1
			// 
			this.picBox1.BackColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(this.picBox1, "picBox1");
			this.picBox1.Name = "picBox1";
			this.picBox1.TabStop = false;
			// 
			// CustomHatchDlg
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.splitContainer1);
			this.Name = "CustomHatchDlg";
			this.Controls.SetChildIndex(this.splitContainer1, 0);
			this._tbPageDesign.ResumeLayout(false);
			this._tbPage90.ResumeLayout(false);
			this._tbPage180.ResumeLayout(false);
			this._tbPage270.ResumeLayout(false);
			this._tbPage360.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.Panel2.PerformLayout();
			this.splitContainer1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
			this.ultraGroupBox2.ResumeLayout(false);
			this.ultraGroupBox2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.tbxName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tabCtrl)).EndInit();
			this.tabCtrl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.chkEnabled)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.grpPreview)).EndInit();
			this.grpPreview.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.picBox1)).EndInit();
			this.ResumeLayout(false);

		}


		#endregion === Designer generated code ============================================================

	}
}
