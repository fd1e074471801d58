/*
 * Property page that edits a directional light's LightSourceProperties. UpdateDialogData runs in
 * both directions: with true it writes the controls into the properties, and with false it loads
 * the properties into the controls. Along the way it converts between the stored direction vector
 * and two angle editors. InitializeComponent builds three groups of controls: general light info,
 * the direction angles, and the radius and shadow-sample settings, which are enabled only while
 * smooth shadows are checked.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ColorSelection;
using Brivelin.CyMath;
namespace Brivelin.CyCore.Graphics3D
{
	public class DirectionalLightSourcePropertyPage : CyUserDialogPage
	{
		public DirectionalLightSourcePropertyPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Disposes the designer container only on explicit disposal, then calls the base Dispose
		/// in both cases.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					this.components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// The flag blocks re-entry, so a call arriving while an update is in progress returns
			// NoOperation; each exit path below clears it again.
			if (this.updatingDialogData)
			{
				return UpdateDialogDataResult.NoOperation;
			}
			this.updatingDialogData = true;
			LightSourceProperties lightSourceProperties = base.Data as LightSourceProperties;
			// Data that is not LightSourceProperties is rejected as DataInvalid without touching
			// any control.
			if (lightSourceProperties == null)
			{
				this.updatingDialogData = false;
				return UpdateDialogDataResult.DataInvalid;
			}
			UpdateDialogDataResult result;
			if (updateDialogData)
			{
				lightSourceProperties.Name = this.m_NameTextBox.Text;
				lightSourceProperties.Enabled = this.m_EnabledAndDeleteableCheckBox.Checked;
				lightSourceProperties.CastsShadows = this.m_CastShadowsCheckBox.Checked;
				lightSourceProperties.LightColor = this.m_ColorSelector.Color;
				lightSourceProperties.Intensity = this.m_IntensityValueTb.Value;
				// Builds the direction from two angles: phi gives the horizontal heading (cos,
				// sin) and tan(theta) the height, then Normalize scales the result to unit length.
				// Example: theta = 45°, phi = 0 gives (1, 0, 1), normalized to about (0.707, 0,
				// 0.707).
				lightSourceProperties.Direction.z = Util.Tan(this.m_DirectTheta.Value);
				lightSourceProperties.Direction.x = Util.Cos(this.m_DirectPhi.Value);
				lightSourceProperties.Direction.y = Util.Sin(this.m_DirectPhi.Value);
				double num = lightSourceProperties.Direction.Normalize();
				lightSourceProperties.ShowLightPreview = this.m_LightPreviewCheckBox.Checked;
				lightSourceProperties.Radius = this.m_RadiusValueTb.Value;
				// The editor value is a double and is truncated to int here; InitializeComponent
				// limits it to 1 through 35.
				lightSourceProperties.ShadowSamples = (int)this.m_ShadowSamplesValueTb.Value;
				lightSourceProperties.CastsSmoothShadows = this.m_CastsSmoothShadowsCheckBox.Checked;
				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				this.m_NameTextBox.Text = lightSourceProperties.Name;
				this.m_EnabledAndDeleteableCheckBox.Checked = lightSourceProperties.Enabled;
				this.m_CastShadowsCheckBox.Checked = lightSourceProperties.CastsShadows;
				this.m_ColorSelector.Color = lightSourceProperties.LightColor;
				this.m_IntensityValueTb.Value = lightSourceProperties.Intensity;
				// Reverses the conversion: theta is atan2 of z over the horizontal length, and phi
				// is atan2 of y over x. The example vector (0.707, 0, 0.707) gives back theta =
				// 45° and phi = 0.
				double num2 = Util.Sqrt(lightSourceProperties.Direction.x * lightSourceProperties.Direction.x + lightSourceProperties.Direction.y * lightSourceProperties.Direction.y);
				double num3 = lightSourceProperties.Direction.z;
				this.m_DirectTheta.Value = Util.Atan2(num3, num2);
				this.m_DirectPhi.Value = Util.Atan2(lightSourceProperties.Direction.y, lightSourceProperties.Direction.x);
				this.m_LightPreviewCheckBox.Checked = lightSourceProperties.ShowLightPreview;
				this.m_RadiusValueTb.Value = lightSourceProperties.Radius;
				this.m_ShadowSamplesValueTb.Value = (double)lightSourceProperties.ShadowSamples;
				this.m_CastsSmoothShadowsCheckBox.Checked = lightSourceProperties.CastsSmoothShadows;
				result = UpdateDialogDataResult.DataValidated;
			}
			// Runs after either direction, so the radius and shadow-sample editors follow the
			// smooth-shadows checkbox.
			this.m_RadiusValueTb.Enabled = this.m_CastsSmoothShadowsCheckBox.Checked;
			this.m_ShadowSamplesValueTb.Enabled = this.m_CastsSmoothShadowsCheckBox.Checked;
			this.updatingDialogData = false;
			return result;
		}

		/// <summary>
		/// Creates the controls, suspends layout, and places them in the three group boxes. It then
		/// applies localized resources and sets editor ranges: theta from -π/2 to π/2, phi up to
		/// 2π, intensity and radius up to 1, and shadow samples from 1 to 35. Finally it resumes
		/// layout.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(DirectionalLightSourcePropertyPage));
			this.m_LightInfoGrp = new UltraGroupBox();
			this.m_ColorSelector = new ColorSelector();
			this.m_LightPreviewCheckBox = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.m_CastShadowsCheckBox = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.m_ColorLbl = new Label();
			this.m_IntensityLbl = new Label();
			this.m_NameLbl = new Label();
			this.m_NameTextBox = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.m_EnabledAndDeleteableCheckBox = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.m_IntensityValueTb = new NumericEditor();
			this.m_DirectionGroup = new UltraGroupBox();
			this.m_ThetaLabel = new Label();
			this.m_PhiLabel = new Label();
			this.m_DirectPhi = new NumericEditor();
			this.m_DirectTheta = new NumericEditor();
			this.m_SphereLightGroup = new UltraGroupBox();
			this.m_RadiusLbl = new Label();
			this.m_ShadowSamplesLbl = new Label();
			this.m_RadiusValueTb = new NumericEditor();
			this.m_CastsSmoothShadowsCheckBox = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.m_ShadowSamplesValueTb = new NumericEditor();
			((ISupportInitialize)this.m_LightInfoGrp).BeginInit();
			this.m_LightInfoGrp.SuspendLayout();
			((ISupportInitialize)this.m_NameTextBox).BeginInit();
			((ISupportInitialize)this.m_IntensityValueTb).BeginInit();
			((ISupportInitialize)this.m_DirectionGroup).BeginInit();
			this.m_DirectionGroup.SuspendLayout();
			((ISupportInitialize)this.m_DirectPhi).BeginInit();
			((ISupportInitialize)this.m_DirectTheta).BeginInit();
			((ISupportInitialize)this.m_SphereLightGroup).BeginInit();
			this.m_SphereLightGroup.SuspendLayout();
			((ISupportInitialize)this.m_RadiusValueTb).BeginInit();
			((ISupportInitialize)this.m_ShadowSamplesValueTb).BeginInit();
			((ISupportInitialize)this).BeginInit();
			base.SuspendLayout();
			this.m_LightInfoGrp.Controls.Add(this.m_ColorSelector);
			this.m_LightInfoGrp.Controls.Add(this.m_LightPreviewCheckBox);
			this.m_LightInfoGrp.Controls.Add(this.m_CastShadowsCheckBox);
			this.m_LightInfoGrp.Controls.Add(this.m_ColorLbl);
			this.m_LightInfoGrp.Controls.Add(this.m_IntensityLbl);
			this.m_LightInfoGrp.Controls.Add(this.m_NameLbl);
			this.m_LightInfoGrp.Controls.Add(this.m_NameTextBox);
			this.m_LightInfoGrp.Controls.Add(this.m_EnabledAndDeleteableCheckBox);
			this.m_LightInfoGrp.Controls.Add(this.m_IntensityValueTb);
			componentResourceManager.ApplyResources(this.m_LightInfoGrp, "m_LightInfoGrp");
			this.m_LightInfoGrp.Name = "m_LightInfoGrp";
			this.m_ColorSelector.Color = Color.White;
			componentResourceManager.ApplyResources(this.m_ColorSelector, "m_ColorSelector");
			this.m_ColorSelector.Name = "m_ColorSelector";
			componentResourceManager.ApplyResources(this.m_LightPreviewCheckBox, "m_LightPreviewCheckBox");
			this.m_LightPreviewCheckBox.Name = "m_LightPreviewCheckBox";
			componentResourceManager.ApplyResources(this.m_CastShadowsCheckBox, "m_CastShadowsCheckBox");
			this.m_CastShadowsCheckBox.Name = "m_CastShadowsCheckBox";
			componentResourceManager.ApplyResources(this.m_ColorLbl, "m_ColorLbl");
			this.m_ColorLbl.Name = "m_ColorLbl";
			componentResourceManager.ApplyResources(this.m_IntensityLbl, "m_IntensityLbl");
			this.m_IntensityLbl.Name = "m_IntensityLbl";
			componentResourceManager.ApplyResources(this.m_NameLbl, "m_NameLbl");
			this.m_NameLbl.Name = "m_NameLbl";
			componentResourceManager.ApplyResources(this.m_NameTextBox, "m_NameTextBox");
			this.m_NameTextBox.Name = "m_NameTextBox";
			componentResourceManager.ApplyResources(this.m_EnabledAndDeleteableCheckBox, "m_EnabledAndDeleteableCheckBox");
			this.m_EnabledAndDeleteableCheckBox.Name = "m_EnabledAndDeleteableCheckBox";
			this.m_IntensityValueTb.BackColor = Color.Transparent;
			componentResourceManager.ApplyResources(this.m_IntensityValueTb, "m_IntensityValueTb");
			this.m_IntensityValueTb.MaxValue = 1.0;
			this.m_IntensityValueTb.Name = "m_IntensityValueTb";
			this.m_IntensityValueTb.Value = 1.0;
			this.m_IntensityValueTb.ValueType = NumericValueType.Common;
			this.m_DirectionGroup.Controls.Add(this.m_ThetaLabel);
			this.m_DirectionGroup.Controls.Add(this.m_PhiLabel);
			this.m_DirectionGroup.Controls.Add(this.m_DirectPhi);
			this.m_DirectionGroup.Controls.Add(this.m_DirectTheta);
			componentResourceManager.ApplyResources(this.m_DirectionGroup, "m_DirectionGroup");
			this.m_DirectionGroup.Name = "m_DirectionGroup";
			componentResourceManager.ApplyResources(this.m_ThetaLabel, "m_ThetaLabel");
			this.m_ThetaLabel.Name = "m_ThetaLabel";
			componentResourceManager.ApplyResources(this.m_PhiLabel, "m_PhiLabel");
			this.m_PhiLabel.Name = "m_PhiLabel";
			this.m_DirectPhi.BackColor = Color.Transparent;
			componentResourceManager.ApplyResources(this.m_DirectPhi, "m_DirectPhi");
			this.m_DirectPhi.MaxValue = 6.283185307179586;
			this.m_DirectPhi.Name = "m_DirectPhi";
			this.m_DirectPhi.Value = 1.0;
			this.m_DirectPhi.ValueType = NumericValueType.Angle;
			this.m_DirectTheta.BackColor = Color.Transparent;
			componentResourceManager.ApplyResources(this.m_DirectTheta, "m_DirectTheta");
			this.m_DirectTheta.MaxValue = 1.5707963267948966;
			this.m_DirectTheta.MinValue = -1.5707963267948966;
			this.m_DirectTheta.Name = "m_DirectTheta";
			this.m_DirectTheta.Value = 1.0;
			this.m_DirectTheta.ValueType = NumericValueType.Angle;
			this.m_SphereLightGroup.Controls.Add(this.m_ShadowSamplesValueTb);
			this.m_SphereLightGroup.Controls.Add(this.m_CastsSmoothShadowsCheckBox);
			this.m_SphereLightGroup.Controls.Add(this.m_RadiusLbl);
			this.m_SphereLightGroup.Controls.Add(this.m_ShadowSamplesLbl);
			this.m_SphereLightGroup.Controls.Add(this.m_RadiusValueTb);
			componentResourceManager.ApplyResources(this.m_SphereLightGroup, "m_SphereLightGroup");
			this.m_SphereLightGroup.Name = "m_SphereLightGroup";
			componentResourceManager.ApplyResources(this.m_RadiusLbl, "m_RadiusLbl");
			this.m_RadiusLbl.Name = "m_RadiusLbl";
			componentResourceManager.ApplyResources(this.m_ShadowSamplesLbl, "m_ShadowSamplesLbl");
			this.m_ShadowSamplesLbl.Name = "m_ShadowSamplesLbl";
			this.m_RadiusValueTb.BackColor = Color.Transparent;
			componentResourceManager.ApplyResources(this.m_RadiusValueTb, "m_RadiusValueTb");
			this.m_RadiusValueTb.MaxValue = 1.0;
			this.m_RadiusValueTb.Name = "m_RadiusValueTb";
			this.m_RadiusValueTb.ValueType = NumericValueType.Length;
			componentResourceManager.ApplyResources(this.m_CastsSmoothShadowsCheckBox, "m_CastsSmoothShadowsCheckBox");
			this.m_CastsSmoothShadowsCheckBox.Name = "m_CastsSmoothShadowsCheckBox";
			this.m_ShadowSamplesValueTb.BackColor = Color.Transparent;
			this.m_ShadowSamplesValueTb.LabelWidth = 20;
			componentResourceManager.ApplyResources(this.m_ShadowSamplesValueTb, "m_ShadowSamplesValueTb");
			this.m_ShadowSamplesValueTb.MaxValue = 35.0;
			this.m_ShadowSamplesValueTb.MinValue = 1.0;
			this.m_ShadowSamplesValueTb.Name = "m_ShadowSamplesValueTb";
			this.m_ShadowSamplesValueTb.Value = 1.0;
			base.Controls.Add(this.m_SphereLightGroup);
			base.Controls.Add(this.m_LightInfoGrp);
			base.Controls.Add(this.m_DirectionGroup);
			base.Name = "DirectionalLightSourcePropertyPage";
			componentResourceManager.ApplyResources(this, "$this");
			((ISupportInitialize)this.m_LightInfoGrp).EndInit();
			this.m_LightInfoGrp.ResumeLayout(false);
			this.m_LightInfoGrp.PerformLayout();
			((ISupportInitialize)this.m_NameTextBox).EndInit();
			((ISupportInitialize)this.m_IntensityValueTb).EndInit();
			((ISupportInitialize)this.m_DirectionGroup).EndInit();
			this.m_DirectionGroup.ResumeLayout(false);
			((ISupportInitialize)this.m_DirectPhi).EndInit();
			((ISupportInitialize)this.m_DirectTheta).EndInit();
			((ISupportInitialize)this.m_SphereLightGroup).EndInit();
			this.m_SphereLightGroup.ResumeLayout(false);
			((ISupportInitialize)this.m_RadiusValueTb).EndInit();
			((ISupportInitialize)this.m_ShadowSamplesValueTb).EndInit();
			((ISupportInitialize)this).EndInit();
			base.ResumeLayout(false);
		}

		private UltraGroupBox m_LightInfoGrp;

		private Label m_NameLbl;

		private UltraTextEditor m_NameTextBox;

		private Label m_ColorLbl;

		private Label m_IntensityLbl;

		private NumericEditor m_IntensityValueTb;

		private UltraCheckEditor m_LightPreviewCheckBox;

		private UltraCheckEditor m_CastShadowsCheckBox;

		private UltraGroupBox m_DirectionGroup;

		private UltraCheckEditor m_EnabledAndDeleteableCheckBox;

		private NumericEditor m_DirectTheta;

		private NumericEditor m_DirectPhi;

		private Label m_ThetaLabel;

		private Label m_PhiLabel;

		private UltraCheckEditor m_CastsSmoothShadowsCheckBox;

		private Label m_RadiusLbl;

		private NumericEditor m_RadiusValueTb;

		private ColorSelector m_ColorSelector;

		private UltraGroupBox m_SphereLightGroup;

		private Label m_ShadowSamplesLbl;

		private NumericEditor m_ShadowSamplesValueTb;

		private IContainer components;
	}
}
