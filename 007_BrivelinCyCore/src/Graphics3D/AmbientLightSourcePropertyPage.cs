/*
 * Shows and edits the settings of a LightSourceProperties object held in Data: name, enabled flag,
 * light color, ambient intensity and preview flag. After the designer code builds the controls,
 * the constructor routes their change events to a visual or a non-visual handler. UpdateDialogData
 * moves values one way per call, either controls to data or data to controls, guarded by the
 * shared updatingDialogData flag.
 */
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyCore.Graphics3D
{
	public class AmbientLightSourcePropertyPage : CyUserDialogPage
	{
		private UltraGroupBox _grpGeneral;
		private Label lblName;
		private UltraTextEditor edName;
		private Label lblColor;
		private Label lblIntensity;
		private Brivelin.CyGUI.Controls.NumericEditor edIntensity;
		private UltraCheckEditor cbEnabled;
		private UltraCheckEditor cbShowPreview;
		private Brivelin.CyGUI.Controls.ColorSelection.ColorSelector edColor;
		private System.ComponentModel.IContainer components;

		public AmbientLightSourcePropertyPage()
		{
			InitializeComponent();
         
			// Subscribing after InitializeComponent keeps the designer's starting values
			// (intensity 1, color white) from raising these events.
			this.cbShowPreview.CheckedChanged       += new System.EventHandler(this.OnVisualParamChanged);
			this.edIntensity.ValueChanged           += new System.EventHandler(this.OnNonVisualParamChanged);
			this.edName.TextChanged                 += new System.EventHandler(this.OnNonVisualParamChanged);
			this.cbEnabled.CheckedChanged           += new System.EventHandler(this.OnVisualParamChanged);
			this.edColor.ColorChanged               += new System.EventHandler(this.OnVisualParamChanged);
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Writing the controls below raises their change events, so any nested call made while
			// the flag is set returns NoOperation.
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;

			updatingDialogData = true;

			var ls = Data as LightSourceProperties;

		   if (ls == null)
			{
				// The flag is cleared before leaving; otherwise every later call would stop at the
				// guard above.
				updatingDialogData = false;
				return UpdateDialogDataResult.DataTypeInvalid;
			}

			UpdateDialogDataResult res;

			// True pulls the control values into the data; false loads the controls from it.
			if (updateDialogData)
			{
				ls.Name               = edName.Text;
				ls.Enabled            = cbEnabled.Checked;
				ls.LightColor         = edColor.Color;
				ls.AmbientIntensity   = edIntensity.Value;
				ls.ShowLightPreview   = cbShowPreview.Checked;
				res                   = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				edName.Text          = ls.Name;
				cbEnabled.Checked    = ls.Enabled;
				edColor.Color        = ls.LightColor;
				edIntensity.Value    = ls.AmbientIntensity;
				cbShowPreview.Checked = ls.ShowLightPreview;
				res                   = UpdateDialogDataResult.DialogUpdated;
			}
			updatingDialogData = false;
			return res;
		}

		#region Component Designer generated code
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(AmbientLightSourcePropertyPage));
			this._grpGeneral = new Infragistics.Win.Misc.UltraGroupBox();
			this.cbShowPreview = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.edIntensity = new Brivelin.CyGUI.Controls.NumericEditor();
			this.lblIntensity = new System.Windows.Forms.Label();
			this.lblColor = new System.Windows.Forms.Label();
			this.lblName = new System.Windows.Forms.Label();
			this.edName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.cbEnabled = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.edColor = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
			((System.ComponentModel.ISupportInitialize)(this._grpGeneral)).BeginInit();
			this._grpGeneral.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.edIntensity)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.edName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// _grpGeneral
			// 
			this._grpGeneral.AccessibleDescription = resources.GetString("_grpGeneral.AccessibleDescription");
			this._grpGeneral.AccessibleName = resources.GetString("_grpGeneral.AccessibleName");
			this._grpGeneral.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("_grpGeneral.Anchor")));
			this._grpGeneral.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("_grpGeneral.BackgroundImage")));
			this._grpGeneral.Controls.Add(this.edColor);
			this._grpGeneral.Controls.Add(this.cbShowPreview);
			this._grpGeneral.Controls.Add(this.edIntensity);
			this._grpGeneral.Controls.Add(this.lblIntensity);
			this._grpGeneral.Controls.Add(this.lblColor);
			this._grpGeneral.Controls.Add(this.lblName);
			this._grpGeneral.Controls.Add(this.edName);
			this._grpGeneral.Controls.Add(this.cbEnabled);
			this._grpGeneral.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("_grpGeneral.Dock")));
			this._grpGeneral.Enabled = ((bool)(resources.GetObject("_grpGeneral.Enabled")));
			this._grpGeneral.Font = ((System.Drawing.Font)(resources.GetObject("_grpGeneral.Font")));
			this._grpGeneral.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("_grpGeneral.ImeMode")));
			this._grpGeneral.Location = ((System.Drawing.Point)(resources.GetObject("_grpGeneral.Location")));
			this._grpGeneral.Name = "_grpGeneral";
			this._grpGeneral.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("_grpGeneral.RightToLeft")));
			this._grpGeneral.Size = ((System.Drawing.Size)(resources.GetObject("_grpGeneral.Size")));
			this._grpGeneral.SupportThemes = false;
			this._grpGeneral.TabIndex = ((int)(resources.GetObject("_grpGeneral.TabIndex")));
			this._grpGeneral.Text = resources.GetString("_grpGeneral.Text");
			this._grpGeneral.Visible = ((bool)(resources.GetObject("_grpGeneral.Visible")));
			// 
			// cbShowPreview
			// 
			this.cbShowPreview.AccessibleDescription = resources.GetString("cbShowPreview.AccessibleDescription");
			this.cbShowPreview.AccessibleName = resources.GetString("cbShowPreview.AccessibleName");
			this.cbShowPreview.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("cbShowPreview.Anchor")));
			this.cbShowPreview.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("cbShowPreview.BackgroundImage")));
			this.cbShowPreview.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("cbShowPreview.Dock")));
			this.cbShowPreview.Enabled = ((bool)(resources.GetObject("cbShowPreview.Enabled")));
			this.cbShowPreview.Font = ((System.Drawing.Font)(resources.GetObject("cbShowPreview.Font")));
			this.cbShowPreview.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("cbShowPreview.ImeMode")));
			this.cbShowPreview.Location = ((System.Drawing.Point)(resources.GetObject("cbShowPreview.Location")));
			this.cbShowPreview.Name = "cbShowPreview";
			this.cbShowPreview.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("cbShowPreview.RightToLeft")));
			this.cbShowPreview.Size = ((System.Drawing.Size)(resources.GetObject("cbShowPreview.Size")));
			this.cbShowPreview.TabIndex = ((int)(resources.GetObject("cbShowPreview.TabIndex")));
			this.cbShowPreview.Text = resources.GetString("cbShowPreview.Text");
			this.cbShowPreview.Visible = ((bool)(resources.GetObject("cbShowPreview.Visible")));
			// 
			// edIntensity
			// 
			this.edIntensity.AccessibleDescription = resources.GetString("edIntensity.AccessibleDescription");
			this.edIntensity.AccessibleName = resources.GetString("edIntensity.AccessibleName");
			this.edIntensity.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("edIntensity.Anchor")));
			this.edIntensity.AutoScroll = ((bool)(resources.GetObject("edIntensity.AutoScroll")));
			this.edIntensity.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("edIntensity.AutoScrollMargin")));
			this.edIntensity.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("edIntensity.AutoScrollMinSize")));
			this.edIntensity.BackColor = System.Drawing.Color.Transparent;
			this.edIntensity.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("edIntensity.BackgroundImage")));
			this.edIntensity.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("edIntensity.Dock")));
			this.edIntensity.Enabled = ((bool)(resources.GetObject("edIntensity.Enabled")));
			this.edIntensity.Font = ((System.Drawing.Font)(resources.GetObject("edIntensity.Font")));
			this.edIntensity.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("edIntensity.ImeMode")));
			this.edIntensity.Location = ((System.Drawing.Point)(resources.GetObject("edIntensity.Location")));
			this.edIntensity.MaxValue = 1;
			this.edIntensity.Name = "edIntensity";
			this.edIntensity.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("edIntensity.RightToLeft")));
			this.edIntensity.Size = ((System.Drawing.Size)(resources.GetObject("edIntensity.Size")));
			this.edIntensity.TabIndex = ((int)(resources.GetObject("edIntensity.TabIndex")));
			this.edIntensity.Value = 1;
			this.edIntensity.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Percentage;
			this.edIntensity.Visible = ((bool)(resources.GetObject("edIntensity.Visible")));
			// 
			// lblIntensity
			// 
			this.lblIntensity.AccessibleDescription = resources.GetString("lblIntensity.AccessibleDescription");
			this.lblIntensity.AccessibleName = resources.GetString("lblIntensity.AccessibleName");
			this.lblIntensity.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("lblIntensity.Anchor")));
			this.lblIntensity.AutoSize = ((bool)(resources.GetObject("lblIntensity.AutoSize")));
			this.lblIntensity.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("lblIntensity.Dock")));
			this.lblIntensity.Enabled = ((bool)(resources.GetObject("lblIntensity.Enabled")));
			this.lblIntensity.Font = ((System.Drawing.Font)(resources.GetObject("lblIntensity.Font")));
			this.lblIntensity.Image = ((System.Drawing.Image)(resources.GetObject("lblIntensity.Image")));
			this.lblIntensity.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblIntensity.ImageAlign")));
			this.lblIntensity.ImageIndex = ((int)(resources.GetObject("lblIntensity.ImageIndex")));
			this.lblIntensity.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("lblIntensity.ImeMode")));
			this.lblIntensity.Location = ((System.Drawing.Point)(resources.GetObject("lblIntensity.Location")));
			this.lblIntensity.Name = "lblIntensity";
			this.lblIntensity.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("lblIntensity.RightToLeft")));
			this.lblIntensity.Size = ((System.Drawing.Size)(resources.GetObject("lblIntensity.Size")));
			this.lblIntensity.TabIndex = ((int)(resources.GetObject("lblIntensity.TabIndex")));
			this.lblIntensity.Text = resources.GetString("lblIntensity.Text");
			this.lblIntensity.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblIntensity.TextAlign")));
			this.lblIntensity.Visible = ((bool)(resources.GetObject("lblIntensity.Visible")));
			// 
			// lblColor
			// 
			this.lblColor.AccessibleDescription = resources.GetString("lblColor.AccessibleDescription");
			this.lblColor.AccessibleName = resources.GetString("lblColor.AccessibleName");
			this.lblColor.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("lblColor.Anchor")));
			this.lblColor.AutoSize = ((bool)(resources.GetObject("lblColor.AutoSize")));
			this.lblColor.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("lblColor.Dock")));
			this.lblColor.Enabled = ((bool)(resources.GetObject("lblColor.Enabled")));
			this.lblColor.Font = ((System.Drawing.Font)(resources.GetObject("lblColor.Font")));
			this.lblColor.Image = ((System.Drawing.Image)(resources.GetObject("lblColor.Image")));
			this.lblColor.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblColor.ImageAlign")));
			this.lblColor.ImageIndex = ((int)(resources.GetObject("lblColor.ImageIndex")));
			this.lblColor.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("lblColor.ImeMode")));
			this.lblColor.Location = ((System.Drawing.Point)(resources.GetObject("lblColor.Location")));
			this.lblColor.Name = "lblColor";
			this.lblColor.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("lblColor.RightToLeft")));
			this.lblColor.Size = ((System.Drawing.Size)(resources.GetObject("lblColor.Size")));
			this.lblColor.TabIndex = ((int)(resources.GetObject("lblColor.TabIndex")));
			this.lblColor.Text = resources.GetString("lblColor.Text");
			this.lblColor.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblColor.TextAlign")));
			this.lblColor.Visible = ((bool)(resources.GetObject("lblColor.Visible")));
			// 
			// lblName
			// 
			this.lblName.AccessibleDescription = resources.GetString("lblName.AccessibleDescription");
			this.lblName.AccessibleName = resources.GetString("lblName.AccessibleName");
			this.lblName.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("lblName.Anchor")));
			this.lblName.AutoSize = ((bool)(resources.GetObject("lblName.AutoSize")));
			this.lblName.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("lblName.Dock")));
			this.lblName.Enabled = ((bool)(resources.GetObject("lblName.Enabled")));
			this.lblName.Font = ((System.Drawing.Font)(resources.GetObject("lblName.Font")));
			this.lblName.Image = ((System.Drawing.Image)(resources.GetObject("lblName.Image")));
			this.lblName.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblName.ImageAlign")));
			this.lblName.ImageIndex = ((int)(resources.GetObject("lblName.ImageIndex")));
			this.lblName.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("lblName.ImeMode")));
			this.lblName.Location = ((System.Drawing.Point)(resources.GetObject("lblName.Location")));
			this.lblName.Name = "lblName";
			this.lblName.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("lblName.RightToLeft")));
			this.lblName.Size = ((System.Drawing.Size)(resources.GetObject("lblName.Size")));
			this.lblName.TabIndex = ((int)(resources.GetObject("lblName.TabIndex")));
			this.lblName.Text = resources.GetString("lblName.Text");
			this.lblName.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("lblName.TextAlign")));
			this.lblName.Visible = ((bool)(resources.GetObject("lblName.Visible")));
			// 
			// edName
			// 
			this.edName.AccessibleDescription = resources.GetString("edName.AccessibleDescription");
			this.edName.AccessibleName = resources.GetString("edName.AccessibleName");
			this.edName.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("edName.Anchor")));
			this.edName.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("edName.BackgroundImage")));
			this.edName.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("edName.Dock")));
			this.edName.Enabled = ((bool)(resources.GetObject("edName.Enabled")));
			this.edName.Font = ((System.Drawing.Font)(resources.GetObject("edName.Font")));
			this.edName.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("edName.ImeMode")));
			this.edName.Location = ((System.Drawing.Point)(resources.GetObject("edName.Location")));
			this.edName.Multiline = ((bool)(resources.GetObject("edName.Multiline")));
			this.edName.Name = "edName";
			this.edName.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("edName.RightToLeft")));
			this.edName.Size = ((System.Drawing.Size)(resources.GetObject("edName.Size")));
			this.edName.TabIndex = ((int)(resources.GetObject("edName.TabIndex")));
			this.edName.Text = resources.GetString("edName.Text");
			this.edName.Visible = ((bool)(resources.GetObject("edName.Visible")));
			// 
			// cbEnabled
			// 
			this.cbEnabled.AccessibleDescription = resources.GetString("cbEnabled.AccessibleDescription");
			this.cbEnabled.AccessibleName = resources.GetString("cbEnabled.AccessibleName");
			this.cbEnabled.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("cbEnabled.Anchor")));
			this.cbEnabled.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("cbEnabled.BackgroundImage")));
			this.cbEnabled.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("cbEnabled.Dock")));
			this.cbEnabled.Enabled = ((bool)(resources.GetObject("cbEnabled.Enabled")));
			this.cbEnabled.Font = ((System.Drawing.Font)(resources.GetObject("cbEnabled.Font")));
			this.cbEnabled.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("cbEnabled.ImeMode")));
			this.cbEnabled.Location = ((System.Drawing.Point)(resources.GetObject("cbEnabled.Location")));
			this.cbEnabled.Name = "cbEnabled";
			this.cbEnabled.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("cbEnabled.RightToLeft")));
			this.cbEnabled.Size = ((System.Drawing.Size)(resources.GetObject("cbEnabled.Size")));
			this.cbEnabled.TabIndex = ((int)(resources.GetObject("cbEnabled.TabIndex")));
			this.cbEnabled.Text = resources.GetString("cbEnabled.Text");
			this.cbEnabled.Visible = ((bool)(resources.GetObject("cbEnabled.Visible")));
			// 
			// edColor
			// 
			this.edColor.AccessibleDescription = resources.GetString("edColor.AccessibleDescription");
			this.edColor.AccessibleName = resources.GetString("edColor.AccessibleName");
			this.edColor.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("edColor.Anchor")));
			this.edColor.AutoScroll = ((bool)(resources.GetObject("edColor.AutoScroll")));
			this.edColor.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("edColor.AutoScrollMargin")));
			this.edColor.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("edColor.AutoScrollMinSize")));
			this.edColor.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("edColor.BackgroundImage")));
			this.edColor.Color = System.Drawing.Color.White;
			this.edColor.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("edColor.Dock")));
			this.edColor.Enabled = ((bool)(resources.GetObject("edColor.Enabled")));
			this.edColor.Font = ((System.Drawing.Font)(resources.GetObject("edColor.Font")));
			this.edColor.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("edColor.ImeMode")));
			this.edColor.Location = ((System.Drawing.Point)(resources.GetObject("edColor.Location")));
			this.edColor.Name = "edColor";
			this.edColor.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("edColor.RightToLeft")));
			this.edColor.Size = ((System.Drawing.Size)(resources.GetObject("edColor.Size")));
			this.edColor.TabIndex = ((int)(resources.GetObject("edColor.TabIndex")));
			this.edColor.Visible = ((bool)(resources.GetObject("edColor.Visible")));
			// 
			// AmbientLightSourcePropertyPage
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.Controls.Add(this._grpGeneral);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.Name = "AmbientLightSourcePropertyPage";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
			this.Text = resources.GetString("$this.Text");
			((System.ComponentModel.ISupportInitialize)(this._grpGeneral)).EndInit();
			this._grpGeneral.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.edIntensity)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.edName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

	}
}
