using System;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyCore.Graphics3D
{
	public class SpotLightSourcePropertyPage : Brivelin.CyGUI.Base.CyUserDialogPage
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public SpotLightSourcePropertyPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Synchronisation
		protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
			{
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;
			}

			updatingDialogData = true;

			LightSourceProperties m_SpotLightSourceProperties = Data as LightSourceProperties;
			if (m_SpotLightSourceProperties == null)
			{
				updatingDialogData = false;
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.DataTypeInvalid;
			}

			Brivelin.CyGUI.Base.UpdateDialogDataResult result;

			if (updateDialogData)
			{
				m_SpotLightSourceProperties.Name = m_tbName.Text;
				m_SpotLightSourceProperties.Enabled = m_cbEnabled.Checked;
				m_SpotLightSourceProperties.CastsShadows = m_cbCasting.Checked;

				m_SpotLightSourceProperties.LightColor = m_ccLightColor.Color;
				m_SpotLightSourceProperties.Intensity = m_neLightIntensity.Value;

				m_SpotLightSourceProperties.Position.x = m_nePositionX.Value;
				m_SpotLightSourceProperties.Position.y = m_nePositionY.Value;
				m_SpotLightSourceProperties.Position.z = m_nePositionZ.Value;

				m_SpotLightSourceProperties.Direction.z = Math.Tan(m_neDirectionElevation.Value);
				m_SpotLightSourceProperties.Direction.x = Math.Cos(m_neDirectionRotation.Value);
				m_SpotLightSourceProperties.Direction.y = Math.Sin(m_neDirectionRotation.Value);
				double norm = m_SpotLightSourceProperties.Direction.Normalize();

				if (m_rbAttenuateNone.Checked)
				{
					m_SpotLightSourceProperties.ConstantAttenuation = 1.0;
					m_SpotLightSourceProperties.LinearAttenuation = 0.0;
					m_SpotLightSourceProperties.QuadraticAttenuation = 0.0;
				}
				else if (m_rbAttenuateLinear.Checked)
				{
					m_SpotLightSourceProperties.ConstantAttenuation = 1.0;
					m_SpotLightSourceProperties.LinearAttenuation = m_neAttenuation.Value;
					m_SpotLightSourceProperties.QuadraticAttenuation = 0.0;
				}
				else if (m_rbAttenuateQuadratic.Checked)
				{
					m_SpotLightSourceProperties.ConstantAttenuation = 1.0;
					m_SpotLightSourceProperties.LinearAttenuation = 0.0;
					m_SpotLightSourceProperties.QuadraticAttenuation = this.m_neAttenuation.Value;
				}

				m_SpotLightSourceProperties.CutoffAngle = m_neSpotCutoffAngle.Value;
				m_SpotLightSourceProperties.CutoffExponent = m_neSpotCutoffExponent.Value;

				m_SpotLightSourceProperties.ShowLightPreview = m_cbShowLightPreview.Checked;

				m_SpotLightSourceProperties.Radius = m_neLightRadius.Value;
				m_SpotLightSourceProperties.ShadowSamples = (int)m_neShadowSamples.Value;
				m_SpotLightSourceProperties.CastsSmoothShadows = m_cbCastSmotheShadows.Checked;

				result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataValidated;
			}
			else
			{
				m_tbName.Text = m_SpotLightSourceProperties.Name;
				m_cbEnabled.Checked = m_SpotLightSourceProperties.Enabled;
				m_cbCasting.Checked = m_SpotLightSourceProperties.CastsShadows;

				m_ccLightColor.Color = m_SpotLightSourceProperties.LightColor;
				m_neLightIntensity.Value = m_SpotLightSourceProperties.Intensity;

				m_nePositionX.Value = m_SpotLightSourceProperties.Position.x;
				m_nePositionY.Value = m_SpotLightSourceProperties.Position.y;
				m_nePositionZ.Value = m_SpotLightSourceProperties.Position.z;

				double xy = Math.Sqrt(m_SpotLightSourceProperties.Direction.x * m_SpotLightSourceProperties.Direction.x + m_SpotLightSourceProperties.Direction.y * m_SpotLightSourceProperties.Direction.y);
				double z = m_SpotLightSourceProperties.Direction.z;
				m_neDirectionElevation.Value = Math.Atan2(z, xy);
				m_neDirectionRotation.Value = Math.Atan2(m_SpotLightSourceProperties.Direction.y, m_SpotLightSourceProperties.Direction.x);

				if (m_SpotLightSourceProperties.QuadraticAttenuation > 0.0001)
				{
					m_rbAttenuateQuadratic.Checked = true;
					m_neAttenuation.Value = m_SpotLightSourceProperties.QuadraticAttenuation;
				}
				else if (m_SpotLightSourceProperties.LinearAttenuation > 0.001)
				{
					m_rbAttenuateLinear.Checked = true;
					m_neAttenuation.Value = m_SpotLightSourceProperties.LinearAttenuation;
				}
				else
				{
					m_rbAttenuateNone.Checked = true;
					m_neAttenuation.Value = 1.0;
				}

				m_neSpotCutoffAngle.Value = m_SpotLightSourceProperties.CutoffAngle;
				m_neSpotCutoffExponent.Value = m_SpotLightSourceProperties.CutoffExponent;

				m_cbShowLightPreview.Checked = m_SpotLightSourceProperties.ShowLightPreview;

				m_neLightRadius.Value = m_SpotLightSourceProperties.Radius;
				m_neShadowSamples.Value = m_SpotLightSourceProperties.ShadowSamples;
				m_cbCastSmotheShadows.Checked = m_SpotLightSourceProperties.CastsSmoothShadows;

				result = Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;
			}

			UpdateDlgCtrls();

			updatingDialogData = false;
			return result;
		}

		void UpdateDlgCtrls()
		{
			m_neAttenuation.Enabled = m_rbAttenuateQuadratic.Checked || m_rbAttenuateLinear.Checked;

			m_neLightRadius.Enabled = m_cbCastSmotheShadows.Checked;
			m_neShadowSamples.Enabled = m_cbCastSmotheShadows.Checked;
		}
		#endregion //Synchronisation

		public void OnDialogPageChangedExternal(object sender, Brivelin.CyGUI.Base.CyUpdateDialogEventArgs e)
		{
			this.UpdateDialogData(false);
		}
		#region Windows Forms Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Brivelin.CyCore.Graphics3D.SpotLightSourcePropertyPage));
			this.gbName = new Infragistics.Win.Misc.UltraGroupBox();
			this.m_ccLightColor = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
			this.m_cbShowLightPreview = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.m_cbCasting = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.lbColor = new System.Windows.Forms.Label();
			this.lbIntensity = new System.Windows.Forms.Label();
			this.lbName = new System.Windows.Forms.Label();
			this.m_tbName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.m_cbEnabled = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.m_neLightIntensity = new Brivelin.CyGUI.Controls.NumericEditor();
			this.gbSpotCutoff = new Infragistics.Win.Misc.UltraGroupBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.m_neSpotCutoffExponent = new Brivelin.CyGUI.Controls.NumericEditor();
			this.m_neSpotCutoffAngle = new Brivelin.CyGUI.Controls.NumericEditor();
			this.gbDirection = new Infragistics.Win.Misc.UltraGroupBox();
			this.label9 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.m_neDirectionElevation = new Brivelin.CyGUI.Controls.NumericEditor();
			this.m_neDirectionRotation = new Brivelin.CyGUI.Controls.NumericEditor();
			this.gbPosition = new Infragistics.Win.Misc.UltraGroupBox();
			this.label7 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.m_nePositionX = new Brivelin.CyGUI.Controls.NumericEditor();
			this.m_nePositionY = new Brivelin.CyGUI.Controls.NumericEditor();
			this.m_nePositionZ = new Brivelin.CyGUI.Controls.NumericEditor();
			this.gbLightAttenuation = new Infragistics.Win.Misc.UltraGroupBox();
			this.m_rbAttenuateQuadratic = new System.Windows.Forms.RadioButton();
			this.m_rbAttenuateLinear = new System.Windows.Forms.RadioButton();
			this.m_rbAttenuateNone = new System.Windows.Forms.RadioButton();
			this.label16 = new System.Windows.Forms.Label();
			this.m_neAttenuation = new Brivelin.CyGUI.Controls.NumericEditor();
			this.gbVarious = new Infragistics.Win.Misc.UltraGroupBox();
			this.m_neShadowSamples = new Brivelin.CyGUI.Controls.NumericEditor();
			this.m_cbCastSmotheShadows = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.label15 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.m_neLightRadius = new Brivelin.CyGUI.Controls.NumericEditor();
			((System.ComponentModel.ISupportInitialize)(this.gbName)).BeginInit();
			this.gbName.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_tbName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neLightIntensity)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.gbSpotCutoff)).BeginInit();
			this.gbSpotCutoff.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_neSpotCutoffExponent)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neSpotCutoffAngle)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.gbDirection)).BeginInit();
			this.gbDirection.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_neDirectionElevation)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neDirectionRotation)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.gbPosition)).BeginInit();
			this.gbPosition.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_nePositionX)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_nePositionY)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_nePositionZ)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.gbLightAttenuation)).BeginInit();
			this.gbLightAttenuation.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_neAttenuation)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.gbVarious)).BeginInit();
			this.gbVarious.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_neShadowSamples)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neLightRadius)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			//
			// gbName
			//
			this.gbName.Controls.Add(this.m_ccLightColor);
			this.gbName.Controls.Add(this.m_cbShowLightPreview);
			this.gbName.Controls.Add(this.m_cbCasting);
			this.gbName.Controls.Add(this.lbColor);
			this.gbName.Controls.Add(this.lbIntensity);
			this.gbName.Controls.Add(this.lbName);
			this.gbName.Controls.Add(this.m_tbName);
			this.gbName.Controls.Add(this.m_cbEnabled);
			this.gbName.Controls.Add(this.m_neLightIntensity);
			resources.ApplyResources(this.gbName, "gbName");
			this.gbName.Name = "gbName";
			//
			// m_ccLightColor
			//
			this.m_ccLightColor.Color = System.Drawing.Color.White;
			resources.ApplyResources(this.m_ccLightColor, "m_ccLightColor");
			this.m_ccLightColor.Name = "m_ccLightColor";
			//
			// m_cbShowLightPreview
			//
			resources.ApplyResources(this.m_cbShowLightPreview, "m_cbShowLightPreview");
			this.m_cbShowLightPreview.Name = "m_cbShowLightPreview";
			//
			// m_cbCasting
			//
			resources.ApplyResources(this.m_cbCasting, "m_cbCasting");
			this.m_cbCasting.Name = "m_cbCasting";
			//
			// lbColor
			//
			resources.ApplyResources(this.lbColor, "lbColor");
			this.lbColor.Name = "lbColor";
			//
			// lbIntensity
			//
			resources.ApplyResources(this.lbIntensity, "lbIntensity");
			this.lbIntensity.Name = "lbIntensity";
			//
			// lbName
			//
			resources.ApplyResources(this.lbName, "lbName");
			this.lbName.Name = "lbName";
			//
			// m_tbName
			//
			resources.ApplyResources(this.m_tbName, "m_tbName");
			this.m_tbName.Name = "m_tbName";
			//
			// m_cbEnabled
			//
			resources.ApplyResources(this.m_cbEnabled, "m_cbEnabled");
			this.m_cbEnabled.Name = "m_cbEnabled";
			//
			// m_neLightIntensity
			//
			this.m_neLightIntensity.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_neLightIntensity, "m_neLightIntensity");
			this.m_neLightIntensity.MaxValue = 1;
			this.m_neLightIntensity.Name = "m_neLightIntensity";
			this.m_neLightIntensity.Value = 1;
			this.m_neLightIntensity.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// gbSpotCutoff
			//
			this.gbSpotCutoff.Controls.Add(this.label1);
			this.gbSpotCutoff.Controls.Add(this.label3);
			this.gbSpotCutoff.Controls.Add(this.m_neSpotCutoffExponent);
			this.gbSpotCutoff.Controls.Add(this.m_neSpotCutoffAngle);
			resources.ApplyResources(this.gbSpotCutoff, "gbSpotCutoff");
			this.gbSpotCutoff.Name = "gbSpotCutoff";
			//
			// label1
			//
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			//
			// label3
			//
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			//
			// m_neSpotCutoffExponent
			//
			this.m_neSpotCutoffExponent.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_neSpotCutoffExponent, "m_neSpotCutoffExponent");
			this.m_neSpotCutoffExponent.MaxValue = 1;
			this.m_neSpotCutoffExponent.Name = "m_neSpotCutoffExponent";
			this.m_neSpotCutoffExponent.Value = 1;
			this.m_neSpotCutoffExponent.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// m_neSpotCutoffAngle
			//
			this.m_neSpotCutoffAngle.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_neSpotCutoffAngle, "m_neSpotCutoffAngle");
			this.m_neSpotCutoffAngle.MaxValue = 3.1415926535897931;
			this.m_neSpotCutoffAngle.Name = "m_neSpotCutoffAngle";
			this.m_neSpotCutoffAngle.Value = 1;
			this.m_neSpotCutoffAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// gbDirection
			//
			this.gbDirection.Controls.Add(this.label9);
			this.gbDirection.Controls.Add(this.label10);
			this.gbDirection.Controls.Add(this.m_neDirectionElevation);
			this.gbDirection.Controls.Add(this.m_neDirectionRotation);
			resources.ApplyResources(this.gbDirection, "gbDirection");
			this.gbDirection.Name = "gbDirection";
			//
			// label9
			//
			resources.ApplyResources(this.label9, "label9");
			this.label9.Name = "label9";
			//
			// label10
			//
			resources.ApplyResources(this.label10, "label10");
			this.label10.Name = "label10";
			//
			// m_neDirectionElevation
			//
			this.m_neDirectionElevation.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_neDirectionElevation, "m_neDirectionElevation");
			this.m_neDirectionElevation.MaxValue = 1.5707963267948966;
			this.m_neDirectionElevation.MinValue = -1.5707963267948966;
			this.m_neDirectionElevation.Name = "m_neDirectionElevation";
			this.m_neDirectionElevation.Value = 1;
			this.m_neDirectionElevation.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// m_neDirectionRotation
			//
			this.m_neDirectionRotation.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_neDirectionRotation, "m_neDirectionRotation");
			this.m_neDirectionRotation.MaxValue = 6.2831853071795862;
			this.m_neDirectionRotation.Name = "m_neDirectionRotation";
			this.m_neDirectionRotation.Value = 1;
			this.m_neDirectionRotation.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// gbPosition
			//
			this.gbPosition.Controls.Add(this.label7);
			this.gbPosition.Controls.Add(this.label8);
			this.gbPosition.Controls.Add(this.label13);
			this.gbPosition.Controls.Add(this.m_nePositionX);
			this.gbPosition.Controls.Add(this.m_nePositionY);
			this.gbPosition.Controls.Add(this.m_nePositionZ);
			resources.ApplyResources(this.gbPosition, "gbPosition");
			this.gbPosition.Name = "gbPosition";
			//
			// label7
			//
			resources.ApplyResources(this.label7, "label7");
			this.label7.Name = "label7";
			//
			// label8
			//
			resources.ApplyResources(this.label8, "label8");
			this.label8.Name = "label8";
			//
			// label13
			//
			resources.ApplyResources(this.label13, "label13");
			this.label13.Name = "label13";
			//
			// m_nePositionX
			//
			this.m_nePositionX.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_nePositionX, "m_nePositionX");
			this.m_nePositionX.MaxValue = 10000;
			this.m_nePositionX.MinValue = -10000;
			this.m_nePositionX.Name = "m_nePositionX";
			this.m_nePositionX.Value = 1;
			this.m_nePositionX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// m_nePositionY
			//
			this.m_nePositionY.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_nePositionY, "m_nePositionY");
			this.m_nePositionY.MaxValue = 10000;
			this.m_nePositionY.MinValue = -10000;
			this.m_nePositionY.Name = "m_nePositionY";
			this.m_nePositionY.Value = 1;
			this.m_nePositionY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// m_nePositionZ
			//
			this.m_nePositionZ.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_nePositionZ, "m_nePositionZ");
			this.m_nePositionZ.MaxValue = 10000;
			this.m_nePositionZ.MinValue = -10000;
			this.m_nePositionZ.Name = "m_nePositionZ";
			this.m_nePositionZ.Value = 1;
			this.m_nePositionZ.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// gbLightAttenuation
			//
			this.gbLightAttenuation.Controls.Add(this.m_rbAttenuateQuadratic);
			this.gbLightAttenuation.Controls.Add(this.m_rbAttenuateLinear);
			this.gbLightAttenuation.Controls.Add(this.m_rbAttenuateNone);
			this.gbLightAttenuation.Controls.Add(this.label16);
			this.gbLightAttenuation.Controls.Add(this.m_neAttenuation);
			resources.ApplyResources(this.gbLightAttenuation, "gbLightAttenuation");
			this.gbLightAttenuation.Name = "gbLightAttenuation";
			//
			// m_rbAttenuateQuadratic
			//
			this.m_rbAttenuateQuadratic.Checked = true;
			resources.ApplyResources(this.m_rbAttenuateQuadratic, "m_rbAttenuateQuadratic");
			this.m_rbAttenuateQuadratic.Name = "m_rbAttenuateQuadratic";
			this.m_rbAttenuateQuadratic.TabStop = true;
			//
			// m_rbAttenuateLinear
			//
			resources.ApplyResources(this.m_rbAttenuateLinear, "m_rbAttenuateLinear");
			this.m_rbAttenuateLinear.Name = "m_rbAttenuateLinear";
			//
			// m_rbAttenuateNone
			//
			resources.ApplyResources(this.m_rbAttenuateNone, "m_rbAttenuateNone");
			this.m_rbAttenuateNone.Name = "m_rbAttenuateNone";
			//
			// label16
			//
			resources.ApplyResources(this.label16, "label16");
			this.label16.Name = "label16";
			//
			// m_neAttenuation
			//
			this.m_neAttenuation.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_neAttenuation, "m_neAttenuation");
			this.m_neAttenuation.MaxValue = 1;
			this.m_neAttenuation.Name = "m_neAttenuation";
			this.m_neAttenuation.Value = 1;
			this.m_neAttenuation.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// gbVarious
			//
			this.gbVarious.Controls.Add(this.m_neShadowSamples);
			this.gbVarious.Controls.Add(this.m_cbCastSmotheShadows);
			this.gbVarious.Controls.Add(this.label15);
			this.gbVarious.Controls.Add(this.label21);
			this.gbVarious.Controls.Add(this.m_neLightRadius);
			resources.ApplyResources(this.gbVarious, "gbVarious");
			this.gbVarious.Name = "gbVarious";
			//
			// m_neShadowSamples
			//
			this.m_neShadowSamples.BackColor = System.Drawing.Color.Transparent;
			this.m_neShadowSamples.LabelWidth = 20;
			resources.ApplyResources(this.m_neShadowSamples, "m_neShadowSamples");
			this.m_neShadowSamples.MaxValue = 35;
			this.m_neShadowSamples.MinValue = 1;
			this.m_neShadowSamples.Name = "m_neShadowSamples";
			this.m_neShadowSamples.Value = 1;
			//
			// m_cbCastSmotheShadows
			//
			resources.ApplyResources(this.m_cbCastSmotheShadows, "m_cbCastSmotheShadows");
			this.m_cbCastSmotheShadows.Name = "m_cbCastSmotheShadows";
			//
			// label15
			//
			resources.ApplyResources(this.label15, "label15");
			this.label15.Name = "label15";
			//
			// label21
			//
			resources.ApplyResources(this.label21, "label21");
			this.label21.Name = "label21";
			//
			// m_neLightRadius
			//
			this.m_neLightRadius.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.m_neLightRadius, "m_neLightRadius");
			this.m_neLightRadius.MaxValue = 1;
			this.m_neLightRadius.Name = "m_neLightRadius";
			this.m_neLightRadius.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			//
			// SpotLightSourcePropertyPage
			//
			this.Controls.Add(this.gbVarious);
			this.Controls.Add(this.gbName);
			this.Controls.Add(this.gbSpotCutoff);
			this.Controls.Add(this.gbDirection);
			this.Controls.Add(this.gbPosition);
			this.Controls.Add(this.gbLightAttenuation);
			this.Name = "SpotLightSourcePropertyPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.gbName)).EndInit();
			this.gbName.ResumeLayout(false);
			this.gbName.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.m_tbName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neLightIntensity)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.gbSpotCutoff)).EndInit();
			this.gbSpotCutoff.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_neSpotCutoffExponent)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neSpotCutoffAngle)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.gbDirection)).EndInit();
			this.gbDirection.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_neDirectionElevation)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neDirectionRotation)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.gbPosition)).EndInit();
			this.gbPosition.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_nePositionX)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_nePositionY)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_nePositionZ)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.gbLightAttenuation)).EndInit();
			this.gbLightAttenuation.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_neAttenuation)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.gbVarious)).EndInit();
			this.gbVarious.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.m_neShadowSamples)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_neLightRadius)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		private Infragistics.Win.Misc.UltraGroupBox gbName;
		private System.Windows.Forms.Label lbName;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor m_tbName;
		private System.Windows.Forms.Label lbColor;
		private System.Windows.Forms.Label lbIntensity;
		private Brivelin.CyGUI.Controls.NumericEditor m_neLightIntensity;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor m_cbEnabled;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor m_cbCasting;
		private Infragistics.Win.Misc.UltraGroupBox gbSpotCutoff;
		private Brivelin.CyGUI.Controls.NumericEditor m_neSpotCutoffAngle;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label1;
		private Brivelin.CyGUI.Controls.NumericEditor m_neSpotCutoffExponent;
		private Infragistics.Win.Misc.UltraGroupBox gbDirection;
		private Brivelin.CyGUI.Controls.NumericEditor m_neDirectionRotation;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label9;
		private Brivelin.CyGUI.Controls.NumericEditor m_neDirectionElevation;
		private Infragistics.Win.Misc.UltraGroupBox gbPosition;
		private Brivelin.CyGUI.Controls.NumericEditor m_nePositionY;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label7;
		private Brivelin.CyGUI.Controls.NumericEditor m_nePositionX;
		private Brivelin.CyGUI.Controls.NumericEditor m_nePositionZ;
		private System.Windows.Forms.Label label16;
		private Infragistics.Win.Misc.UltraGroupBox gbLightAttenuation;
		private System.Windows.Forms.RadioButton m_rbAttenuateQuadratic;
		private System.Windows.Forms.RadioButton m_rbAttenuateLinear;
		private System.Windows.Forms.RadioButton m_rbAttenuateNone;
		private Brivelin.CyGUI.Controls.NumericEditor m_neAttenuation;
		private Brivelin.CyGUI.Controls.ColorSelection.ColorSelector m_ccLightColor;
		private Brivelin.CyGUI.Controls.NumericEditor m_neLightRadius;
		private Infragistics.Win.Misc.UltraGroupBox gbVarious;
		private Brivelin.CyGUI.Controls.NumericEditor m_neShadowSamples;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor m_cbCastSmotheShadows;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.Label label21;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor m_cbShowLightPreview;
	}
}
