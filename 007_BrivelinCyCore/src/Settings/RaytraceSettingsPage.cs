/*
 * Shows raytrace settings on a dialog page and moves them between the page's controls and a
 * RaytraceSettings object held in the page's Data. UpdateDialogData(false) fills the controls from
 * the settings, and UpdateDialogData(true) writes the control values back into them. The
 * anti-alias and priority enums are mapped to fixed combo-box positions, so each switch pair must
 * match the item order built in InitializeComponent. After either direction, UpdateEnabled greys
 * out the editors whose controlling check box is cleared.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.Preview;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyCore.Settings
{
	public class RaytraceSettingsPage : CyUserDialogPage
	{
		/// <summary>
		/// Handlers are attached only after InitializeComponent, so the start values it assigns to
		/// the editors do not report a page change.
		/// </summary>
		public RaytraceSettingsPage()
		{
			InitializeComponent();
			// Each control reports its change to the page, as the grid page's do, so that OK keeps it.
			antialiasComboBox.SelectedIndexChanged += new EventHandler(OnDialogPageChanged);
			priorityComboBox.SelectedIndexChanged += new EventHandler(OnDialogPageChanged);
			// Every check box and numeric editor below reports its change through the same handler
			// as the combo boxes.
			foreach (CheckBox box in new CheckBox[] { ambientOcclusionCheckBox, environmentLightingCheckBox, environmentShadowsCheckBox, panoramaCheckBox, smoothShadowsCheckEditor, overrideShadowsCheckEditor })
				box.CheckedChanged += new EventHandler(OnDialogPageChanged);
			foreach (NumericEditor editor in new NumericEditor[] { occlusionIntensityEditor, occlusionSamplesEditor, environmentIntensityEditor, environmentSamplesEditor, shadowSamplesEditor })
				editor.ValueChanged += new EventHandler(OnDialogPageChanged);
		}

		/// <summary>
		/// Disposes the designer container only on an explicit Dispose call, then lets the base
		/// class release its own resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// A nested call made while one is still running returns NoOperation; the control
		/// assignments below can raise change events during that time. Data that is not a
		/// RaytraceSettings gives DataInvalid. The flag is cleared before that return so later
		/// calls still work.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;

			updatingDialogData = true;

			RaytraceSettings settings = Data as RaytraceSettings;

			if (settings == null)
			{
				updatingDialogData = false;

				return UpdateDialogDataResult.DataInvalid;
			}

			UpdateDialogDataResult result;

			if (!updateDialogData)
			{
				// Each enum value gets a fixed list position, for example Middle selects index 2.
				// A value outside these four cases leaves the current selection as it is.
				switch (settings.AAMode)
				{
					case AntialiasMode.None:
						antialiasComboBox.SelectedIndex = 0;
						break;

					case AntialiasMode.Light:
						antialiasComboBox.SelectedIndex = 1;
						break;

					case AntialiasMode.Middle:
						antialiasComboBox.SelectedIndex = 2;
						break;

					case AntialiasMode.Strong:
						antialiasComboBox.SelectedIndex = 3;
						break;
				}

				// Priority items run from highest to lowest, so Highest is 0 and Lowest is 4. This
				// matches the five items added to the combo box.
				switch (settings.Priority)
				{
					case ThreadPriority.Highest:

						priorityComboBox.SelectedIndex = 0;

						break;

					case ThreadPriority.AboveNormal:

						priorityComboBox.SelectedIndex = 1;

						break;

					case ThreadPriority.Normal:

						priorityComboBox.SelectedIndex = 2;

						break;

					case ThreadPriority.BelowNormal:

						priorityComboBox.SelectedIndex = 3;

						break;

					case ThreadPriority.Lowest:

						priorityComboBox.SelectedIndex = 4;

						break;
				}

				ambientOcclusionCheckBox.Checked = settings.AmbientOcclusion;
				occlusionIntensityEditor.Value = settings.AmbientOcclusionIntensity;
				occlusionSamplesEditor.Value = settings.AmbientOcclusionSamples;
				environmentLightingCheckBox.Checked = settings.EnvironmentLighting;
				environmentIntensityEditor.Value = settings.EnvironmentLightingIntensity;
				environmentSamplesEditor.Value = settings.EnvironmentLightingSamples;
				environmentShadowsCheckBox.Checked = settings.EnvironmentLightingShadows;
				panoramaCheckBox.Checked = settings.Panorama;
				smoothShadowsCheckEditor.Checked = settings.SmoothShadows;
				overrideShadowsCheckEditor.Checked = settings.OverrideShadowSettings;
				shadowSamplesEditor.Value = settings.ShadowSamples;

				result = UpdateDialogDataResult.DialogUpdated;
			}
			else
			{
				// This reverses the mapping above. If no item is selected, SelectedIndex is -1 and
				// AAMode keeps its previous value.
				switch (antialiasComboBox.SelectedIndex)
				{
					case 0:
						settings.AAMode = AntialiasMode.None;
						break;

					case 1:
						settings.AAMode = AntialiasMode.Light;
						break;

					case 2:
						settings.AAMode = AntialiasMode.Middle;
						break;

					case 3:
						settings.AAMode = AntialiasMode.Strong;
						break;
				}

				switch (priorityComboBox.SelectedIndex)
				{
					case 0:

						settings.Priority = ThreadPriority.Highest;

						break;

					case 1:

						settings.Priority = ThreadPriority.AboveNormal;

						break;

					case 2:

						settings.Priority = ThreadPriority.Normal;

						break;

					case 3:

						settings.Priority = ThreadPriority.BelowNormal;

						break;

					case 4:

						settings.Priority = ThreadPriority.Lowest;

						break;
				}

				settings.AmbientOcclusion = ambientOcclusionCheckBox.Checked;
				settings.AmbientOcclusionIntensity = occlusionIntensityEditor.Value;
				// The double from the editor is truncated toward zero when cast to int, for
				// example 3.7 becomes 3.
				settings.AmbientOcclusionSamples = (int)occlusionSamplesEditor.Value;
				settings.EnvironmentLighting = environmentLightingCheckBox.Checked;
				settings.EnvironmentLightingIntensity = environmentIntensityEditor.Value;
				settings.EnvironmentLightingSamples = (int)environmentSamplesEditor.Value;
				settings.EnvironmentLightingShadows = environmentShadowsCheckBox.Checked;
				settings.Panorama = panoramaCheckBox.Checked;
				settings.SmoothShadows = smoothShadowsCheckEditor.Checked;
				settings.ShadowSamples = (int)shadowSamplesEditor.Value;
				settings.OverrideShadowSettings = overrideShadowsCheckEditor.Checked;

				result = UpdateDialogDataResult.DataValidated;
			}

			// Runs in both directions, so enabled states also match the check boxes right after
			// the settings are loaded.
			UpdateEnabled();

			updatingDialogData = false;

			return result;
		}

		/// <summary>
		/// The shadow samples editor is usable only when both smooth shadows and override are
		/// checked. The override box itself needs smooth shadows. For example, smooth cleared and
		/// override checked disables both.
		/// </summary>
		void UpdateEnabled()
		{
			occlusionIntensityEditor.Enabled = ambientOcclusionCheckBox.Checked;
			occlusionSamplesEditor.Enabled = ambientOcclusionCheckBox.Checked;

			environmentIntensityEditor.Enabled = environmentLightingCheckBox.Checked;
			environmentSamplesEditor.Enabled = environmentLightingCheckBox.Checked;
			environmentShadowsCheckBox.Enabled = environmentLightingCheckBox.Checked;

			shadowSamplesEditor.Enabled = smoothShadowsCheckEditor.Checked && overrideShadowsCheckEditor.Checked;
			overrideShadowsCheckEditor.Enabled = smoothShadowsCheckEditor.Checked;
		}

		#region Private stuff

		/// <summary>
		/// Builds the three group boxes and sets the editor ranges. Environment samples go up to
		/// 40. Occlusion samples go up to 35. Shadow samples run from 1 to 35. The environment
		/// intensity runs from 0.01 to 10 and the occlusion intensity from 0.01 to 5. The start
		/// values set here are replaced when UpdateDialogData loads the settings.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(RaytraceSettingsPage));
			generalGroupBox = new GroupBox();
			panoramaCheckBox = new CheckBox();
			priorityComboBox = new ComboBox();
			priorityLabel = new Label();
			antialiasComboBox = new ComboBox();
			antialiasLabel = new Label();
			lightingGroupBox = new GroupBox();
			environmentShadowsCheckBox = new CheckBox();
			environmentSamplesLabel = new Label();
			environmentSamplesEditor = new NumericEditor();
			environmentIntensityLabel = new Label();
			environmentIntensityEditor = new NumericEditor();
			environmentLightingCheckBox = new CheckBox();
			occlusionSamplesLabel = new Label();
			occlusionSamplesEditor = new NumericEditor();
			occlusionIntensityLabel = new Label();
			occlusionIntensityEditor = new NumericEditor();
			ambientOcclusionCheckBox = new CheckBox();
			shadowsGroupBox = new UltraGroupBox();
			shadowSamplesEditor = new NumericEditor();
			smoothShadowsCheckEditor = new UltraCheckEditor();
			shadowSamplesLabel = new Label();
			overrideShadowsCheckEditor = new UltraCheckEditor();
			generalGroupBox.SuspendLayout();
			lightingGroupBox.SuspendLayout();
			((ISupportInitialize)environmentSamplesEditor).BeginInit();
			((ISupportInitialize)environmentIntensityEditor).BeginInit();
			((ISupportInitialize)occlusionSamplesEditor).BeginInit();
			((ISupportInitialize)occlusionIntensityEditor).BeginInit();
			((ISupportInitialize)shadowsGroupBox).BeginInit();
			shadowsGroupBox.SuspendLayout();
			((ISupportInitialize)shadowSamplesEditor).BeginInit();
			((ISupportInitialize)this).BeginInit();
			SuspendLayout();

			generalGroupBox.Controls.Add(panoramaCheckBox);
			generalGroupBox.Controls.Add(priorityComboBox);
			generalGroupBox.Controls.Add(priorityLabel);
			generalGroupBox.Controls.Add(antialiasComboBox);
			generalGroupBox.Controls.Add(antialiasLabel);

			resources.ApplyResources(generalGroupBox, A.UA.L(44158));
			generalGroupBox.Name = A.UA.L(44158);
			generalGroupBox.TabStop = false;

			resources.ApplyResources(panoramaCheckBox, A.UA.L(44183));
			panoramaCheckBox.Name = A.UA.L(44183);
			panoramaCheckBox.UseVisualStyleBackColor = true;

			priorityComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			resources.ApplyResources(priorityComboBox, A.UA.L(44206));
			priorityComboBox.Items.AddRange(new object[] { resources.GetString(A.UA.L(44229)), resources.GetString(A.UA.L(44264)), resources.GetString(A.UA.L(44301)), resources.GetString(A.UA.L(44338)), resources.GetString(A.UA.L(44375)) });
			priorityComboBox.Name = A.UA.L(44206);

			resources.ApplyResources(priorityLabel, A.UA.L(44412));
			priorityLabel.Name = A.UA.L(44412);

			antialiasComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			resources.ApplyResources(antialiasComboBox, A.UA.L(44435));
			antialiasComboBox.Items.AddRange(new object[] { resources.GetString(A.UA.L(44466)), resources.GetString(A.UA.L(44509)), resources.GetString(A.UA.L(44554)), resources.GetString(A.UA.L(44599)) });
			antialiasComboBox.Name = A.UA.L(44435);

			resources.ApplyResources(antialiasLabel, A.UA.L(44644));
			antialiasLabel.Name = A.UA.L(44644);

			lightingGroupBox.Controls.Add(environmentShadowsCheckBox);
			lightingGroupBox.Controls.Add(environmentSamplesLabel);
			lightingGroupBox.Controls.Add(environmentSamplesEditor);
			lightingGroupBox.Controls.Add(environmentIntensityLabel);
			lightingGroupBox.Controls.Add(environmentIntensityEditor);
			lightingGroupBox.Controls.Add(environmentLightingCheckBox);
			lightingGroupBox.Controls.Add(occlusionSamplesLabel);
			lightingGroupBox.Controls.Add(occlusionSamplesEditor);
			lightingGroupBox.Controls.Add(occlusionIntensityLabel);
			lightingGroupBox.Controls.Add(occlusionIntensityEditor);
			lightingGroupBox.Controls.Add(ambientOcclusionCheckBox);

			resources.ApplyResources(lightingGroupBox, A.UA.L(44669));
			lightingGroupBox.Name = A.UA.L(44669);
			lightingGroupBox.TabStop = false;

			resources.ApplyResources(environmentShadowsCheckBox, A.UA.L(44690));
			environmentShadowsCheckBox.Name = A.UA.L(44690);
			environmentShadowsCheckBox.UseVisualStyleBackColor = true;

			resources.ApplyResources(environmentSamplesLabel, A.UA.L(44749));
			environmentSamplesLabel.Name = A.UA.L(44749);

			environmentSamplesEditor.BackColor = Color.Transparent;
			environmentSamplesEditor.LabelWidth = 20;
			resources.ApplyResources(environmentSamplesEditor, A.UA.L(44808));
			environmentSamplesEditor.MaxValue = 40;
			environmentSamplesEditor.Name = A.UA.L(44808);
			environmentSamplesEditor.Value = 1.0;

			resources.ApplyResources(environmentIntensityLabel, A.UA.L(44867));
			environmentIntensityLabel.Name = A.UA.L(44867);

			environmentIntensityEditor.BackColor = Color.Transparent;
			environmentIntensityEditor.LabelWidth = 20;
			resources.ApplyResources(environmentIntensityEditor, A.UA.L(44928));
			environmentIntensityEditor.MaxValue = 10;
			environmentIntensityEditor.MinValue = 0.01;
			environmentIntensityEditor.Name = A.UA.L(44928);
			environmentIntensityEditor.Value = 5.0;
			environmentIntensityEditor.ValueType = NumericValueType.Common;

			resources.ApplyResources(environmentLightingCheckBox, A.UA.L(44991));
			environmentLightingCheckBox.Name = A.UA.L(44991);
			environmentLightingCheckBox.UseVisualStyleBackColor = true;

			resources.ApplyResources(occlusionSamplesLabel, A.UA.L(45036));
			occlusionSamplesLabel.Name = A.UA.L(45036);

			occlusionSamplesEditor.BackColor = Color.Transparent;
			occlusionSamplesEditor.LabelWidth = 20;
			resources.ApplyResources(occlusionSamplesEditor, A.UA.L(45089));
			occlusionSamplesEditor.MaxValue = 35;
			occlusionSamplesEditor.Name = A.UA.L(45089);
			occlusionSamplesEditor.Value = 1.0;

			resources.ApplyResources(occlusionIntensityLabel, A.UA.L(45142));
			occlusionIntensityLabel.Name = A.UA.L(45142);

			occlusionIntensityEditor.BackColor = Color.Transparent;
			occlusionIntensityEditor.LabelWidth = 20;
			resources.ApplyResources(occlusionIntensityEditor, A.UA.L(45199));
			occlusionIntensityEditor.MaxValue = 5;
			occlusionIntensityEditor.MinValue = 0.01;
			occlusionIntensityEditor.Name = A.UA.L(45199);
			occlusionIntensityEditor.Value = 5.0;
			occlusionIntensityEditor.ValueType = NumericValueType.Common;

			resources.ApplyResources(ambientOcclusionCheckBox, A.UA.L(45256));
			ambientOcclusionCheckBox.Name = A.UA.L(45256);
			ambientOcclusionCheckBox.UseVisualStyleBackColor = true;

			shadowsGroupBox.Controls.Add(overrideShadowsCheckEditor);
			shadowsGroupBox.Controls.Add(shadowSamplesEditor);
			shadowsGroupBox.Controls.Add(smoothShadowsCheckEditor);
			shadowsGroupBox.Controls.Add(shadowSamplesLabel);

			resources.ApplyResources(shadowsGroupBox, A.UA.L(45295));
			shadowsGroupBox.Name = A.UA.L(45295);

			shadowSamplesEditor.BackColor = Color.Transparent;
			shadowSamplesEditor.LabelWidth = 20;
			resources.ApplyResources(shadowSamplesEditor, A.UA.L(45332));
			shadowSamplesEditor.MaxValue = 35;
			shadowSamplesEditor.MinValue = 1;
			shadowSamplesEditor.Name = A.UA.L(45332);
			shadowSamplesEditor.Value = 1.0;

			resources.ApplyResources(smoothShadowsCheckEditor, A.UA.L(45365));
			smoothShadowsCheckEditor.Name = A.UA.L(45365);

			resources.ApplyResources(shadowSamplesLabel, A.UA.L(45398));
			shadowSamplesLabel.Name = A.UA.L(45398);

			resources.ApplyResources(overrideShadowsCheckEditor, A.UA.L(45431));
			overrideShadowsCheckEditor.Name = A.UA.L(45431);

			Controls.Add(shadowsGroupBox);
			Controls.Add(lightingGroupBox);
			Controls.Add(generalGroupBox);
			Name = A.UA.L(45482);

			resources.ApplyResources(this, A.UA.L(7918));

			generalGroupBox.ResumeLayout(false);
			generalGroupBox.PerformLayout();
			lightingGroupBox.ResumeLayout(false);
			lightingGroupBox.PerformLayout();
			((ISupportInitialize)environmentSamplesEditor).EndInit();
			((ISupportInitialize)environmentIntensityEditor).EndInit();
			((ISupportInitialize)occlusionSamplesEditor).EndInit();
			((ISupportInitialize)occlusionIntensityEditor).EndInit();
			((ISupportInitialize)shadowsGroupBox).EndInit();
			shadowsGroupBox.ResumeLayout(false);
			((ISupportInitialize)shadowSamplesEditor).EndInit();
			((ISupportInitialize)this).EndInit();
			ResumeLayout(false);
		}

		private GroupBox generalGroupBox;
		private Label antialiasLabel;
		private ComboBox antialiasComboBox;
		private GroupBox lightingGroupBox;
		private CheckBox ambientOcclusionCheckBox;
		private Label occlusionIntensityLabel;
		private NumericEditor occlusionIntensityEditor;
		private Label occlusionSamplesLabel;
		private NumericEditor occlusionSamplesEditor;
		private Label environmentSamplesLabel;
		private NumericEditor environmentSamplesEditor;
		private Label environmentIntensityLabel;
		private NumericEditor environmentIntensityEditor;
		private CheckBox environmentLightingCheckBox;
		private CheckBox environmentShadowsCheckBox;
		private ComboBox priorityComboBox;
		private Label priorityLabel;
		private CheckBox panoramaCheckBox;
		private UltraGroupBox shadowsGroupBox;
		private NumericEditor shadowSamplesEditor;
		private UltraCheckEditor smoothShadowsCheckEditor;
		private Label shadowSamplesLabel;
		private UltraCheckEditor overrideShadowsCheckEditor;
		private IContainer components;
		#endregion Private stuff
	}
}
