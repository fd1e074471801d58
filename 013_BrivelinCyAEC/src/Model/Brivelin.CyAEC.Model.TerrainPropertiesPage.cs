/*
 * Shows and edits the base height of a TerrainProperties object in one numeric editor.
 * OnInitDialogPage loads the value, and UpdateDialogData moves it to the editor or back to the
 * data object depending on its flag. The editor is limited to the range -11000 to 9000.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyAEC.Model
{
	public class TerrainPropertiesPage : CyUserDialogPage
	{
		#region Constructors

		public TerrainPropertiesPage()
		{
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion


		#region Protected

		#region Protected - Overrides
		/// <summary>
		/// Fills the editor only when Data is a TerrainProperties; the base handler always runs.
		/// </summary>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			TerrainProperties props = Data as TerrainProperties;
			if (props != null)
			{
				_baseHeight.Value = props.BaseHeight;
			}

			base.OnInitDialogPage(sender, e);
		}

		/// <summary>
		/// The flag is reset before the invalid-type return, so later calls are not left blocked.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			//We should not be changing the selection while the page is updating
			if (updatingDialogData)
			{
				return UpdateDialogDataResult.NotApplicable;
			}

			updatingDialogData = true;

			//Make sure we're dealing with a TerrainProperties object
			TerrainProperties props = Data as TerrainProperties;
			if (props == null)
			{
				updatingDialogData = false;
				return UpdateDialogDataResult.DataObjectIsInvalidType;
			}

			UpdateDialogDataResult dialogResult = UpdateDialogDataResult.Unknown;

			//Update the values on the dialog page
			if (!updateDialogData)
			{
				_baseHeight.Value = props.BaseHeight;

				dialogResult = UpdateDialogDataResult.UpdatedDialog;
			}
			//Update the values on the object
			else
			{
				// The editor value is cast to double.
				props.BaseHeight = (double)_baseHeight.Value;

				dialogResult = UpdateDialogDataResult.UpdatedDataObject;
			}

			updatingDialogData = false;
			return dialogResult;
		}
		#endregion
		#endregion


		#region Private

		#region Private - Variables
		private Infragistics.Win.Misc.UltraGroupBox _groupBox;
		private Brivelin.CyGUI.Controls.NumericEditor _baseHeight;
		private System.Windows.Forms.Label _baseHeightLabel;
		private System.ComponentModel.IContainer components;
		#endregion

		#region Private - Designer
		/// <summary>
		/// Apart from the value range and value type, each property comes from this page's
		/// resources.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(TerrainPropertiesPage));
			this._groupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this._baseHeight = new Brivelin.CyGUI.Controls.NumericEditor();
			this._baseHeightLabel = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this._groupBox)).BeginInit();
			this._groupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._baseHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// _groupBox
			// 
			this._groupBox.AccessibleDescription = resources.GetString("_groupBox.AccessibleDescription");
			this._groupBox.AccessibleName = resources.GetString("_groupBox.AccessibleName");
			this._groupBox.Anchor = (System.Windows.Forms.AnchorStyles)resources.GetObject("_groupBox.Anchor");
			this._groupBox.BackgroundImage = (System.Drawing.Image)resources.GetObject("_groupBox.BackgroundImage");
			this._groupBox.Controls.Add(this._baseHeightLabel);
			this._groupBox.Controls.Add(this._baseHeight);
			this._groupBox.Dock = (System.Windows.Forms.DockStyle)resources.GetObject("_groupBox.Dock");
			this._groupBox.Enabled = (bool)resources.GetObject("_groupBox.Enabled");
			this._groupBox.Font = (System.Drawing.Font)resources.GetObject("_groupBox.Font");
			this._groupBox.ImeMode = (System.Windows.Forms.ImeMode)resources.GetObject("_groupBox.ImeMode");
			this._groupBox.Location = (System.Drawing.Point)resources.GetObject("_groupBox.Location");
			this._groupBox.Name = "_groupBox";
			this._groupBox.RightToLeft = (System.Windows.Forms.RightToLeft)resources.GetObject("_groupBox.RightToLeft");
			this._groupBox.Size = (System.Drawing.Size)resources.GetObject("_groupBox.Size");
			this._groupBox.SupportThemes = false;
			this._groupBox.TabIndex = (int)resources.GetObject("_groupBox.TabIndex");
			this._groupBox.Text = resources.GetString("_groupBox.Text");
			this._groupBox.Visible = (bool)resources.GetObject("_groupBox.Visible");
			// 
			// _baseHeight
			// 
			this._baseHeight.AccessibleDescription = resources.GetString("_baseHeight.AccessibleDescription");
			this._baseHeight.AccessibleName = resources.GetString("_baseHeight.AccessibleName");
			this._baseHeight.Anchor = (System.Windows.Forms.AnchorStyles)resources.GetObject("_baseHeight.Anchor");
			this._baseHeight.AutoScroll = (bool)resources.GetObject("_baseHeight.AutoScroll");
			this._baseHeight.AutoScrollMargin = (System.Drawing.Size)resources.GetObject("_baseHeight.AutoScrollMargin");
			this._baseHeight.AutoScrollMinSize = (System.Drawing.Size)resources.GetObject("_baseHeight.AutoScrollMinSize");
			this._baseHeight.BackColor = System.Drawing.Color.Transparent;
			this._baseHeight.BackgroundImage = (System.Drawing.Image)resources.GetObject("_baseHeight.BackgroundImage");
			this._baseHeight.Dock = (System.Windows.Forms.DockStyle)resources.GetObject("_baseHeight.Dock");
			this._baseHeight.Enabled = (bool)resources.GetObject("_baseHeight.Enabled");
			this._baseHeight.Font = (System.Drawing.Font)resources.GetObject("_baseHeight.Font");
			this._baseHeight.ImeMode = (System.Windows.Forms.ImeMode)resources.GetObject("_baseHeight.ImeMode");
			this._baseHeight.Location = (System.Drawing.Point)resources.GetObject("_baseHeight.Location");
			this._baseHeight.MaxValue = 9000d;
			this._baseHeight.MinValue = -11000d;
			this._baseHeight.Name = "_baseHeight";
			this._baseHeight.RightToLeft = (System.Windows.Forms.RightToLeft)resources.GetObject("_baseHeight.RightToLeft");
			this._baseHeight.Size = (System.Drawing.Size)resources.GetObject("_baseHeight.Size");
			this._baseHeight.TabIndex = (int)resources.GetObject("_baseHeight.TabIndex");
			this._baseHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this._baseHeight.Visible = (bool)resources.GetObject("_baseHeight.Visible");
			// 
			// _baseHeightLabel
			// 
			this._baseHeightLabel.AccessibleDescription = resources.GetString("_baseHeightLabel.AccessibleDescription");
			this._baseHeightLabel.AccessibleName = resources.GetString("_baseHeightLabel.AccessibleName");
			this._baseHeightLabel.Anchor = (System.Windows.Forms.AnchorStyles)resources.GetObject("_baseHeightLabel.Anchor");
			this._baseHeightLabel.AutoSize = (bool)resources.GetObject("_baseHeightLabel.AutoSize");
			this._baseHeightLabel.Dock = (System.Windows.Forms.DockStyle)resources.GetObject("_baseHeightLabel.Dock");
			this._baseHeightLabel.Enabled = (bool)resources.GetObject("_baseHeightLabel.Enabled");
			this._baseHeightLabel.Font = (System.Drawing.Font)resources.GetObject("_baseHeightLabel.Font");
			this._baseHeightLabel.Image = (System.Drawing.Image)resources.GetObject("_baseHeightLabel.Image");
			this._baseHeightLabel.ImageAlign = (System.Drawing.ContentAlignment)resources.GetObject("_baseHeightLabel.ImageAlign");
			this._baseHeightLabel.ImageIndex = (int)resources.GetObject("_baseHeightLabel.ImageIndex");
			this._baseHeightLabel.ImeMode = (System.Windows.Forms.ImeMode)resources.GetObject("_baseHeightLabel.ImeMode");
			this._baseHeightLabel.Location = (System.Drawing.Point)resources.GetObject("_baseHeightLabel.Location");
			this._baseHeightLabel.Name = "_baseHeightLabel";
			this._baseHeightLabel.RightToLeft = (System.Windows.Forms.RightToLeft)resources.GetObject("_baseHeightLabel.RightToLeft");
			this._baseHeightLabel.Size = (System.Drawing.Size)resources.GetObject("_baseHeightLabel.Size");
			this._baseHeightLabel.TabIndex = (int)resources.GetObject("_baseHeightLabel.TabIndex");
			this._baseHeightLabel.Text = resources.GetString("_baseHeightLabel.Text");
			this._baseHeightLabel.TextAlign = (System.Drawing.ContentAlignment)resources.GetObject("_baseHeightLabel.TextAlign");
			this._baseHeightLabel.Visible = (bool)resources.GetObject("_baseHeightLabel.Visible");
			// 
			// TerrainPropertiesPage
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScroll = (bool)resources.GetObject("$this.AutoScroll");
			this.AutoScrollMargin = (System.Drawing.Size)resources.GetObject("$this.AutoScrollMargin");
			this.AutoScrollMinSize = (System.Drawing.Size)resources.GetObject("$this.AutoScrollMinSize");
			this.BackgroundImage = (System.Drawing.Image)resources.GetObject("$this.BackgroundImage");
			this.Controls.Add(this._groupBox);
			this.Enabled = (bool)resources.GetObject("$this.Enabled");
			this.Font = (System.Drawing.Font)resources.GetObject("$this.Font");
			this.ImeMode = (System.Windows.Forms.ImeMode)resources.GetObject("$this.ImeMode");
			this.Location = (System.Drawing.Point)resources.GetObject("$this.Location");
			this.Name = "TerrainPropertiesPage";
			this.RightToLeft = (System.Windows.Forms.RightToLeft)resources.GetObject("$this.RightToLeft");
			this.Size = (System.Drawing.Size)resources.GetObject("$this.Size");
			this.Text = resources.GetString("$this.Text");
			((System.ComponentModel.ISupportInitialize)(this._groupBox)).EndInit();
			this._groupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._baseHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		#endregion

	}
}
