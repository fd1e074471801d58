/*
 * Provides a Windows Forms dialog page for editing one BaseMaterialData object, with its controls
 * arranged in six group boxes covering general, specular, transparency and refraction, emissive,
 * normal map and preview settings. The constructor calls Initialize, which builds every control
 * and fills most layout and text from the page's resource set. After that, UpdateDialogData moves
 * values in one direction per call: from the controls into the data object, or from the data
 * object back into the controls. The updatingDialogData flag is shared state that stops a nested
 * call from running while a copy is in progress. Picking an entry in the refraction examples combo
 * box copies a value from the iors list into the refraction editor.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ColorSelection;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Graphics3D {
	/// <summary>
	/// Each material property has one control here, and UpdateDialogData pairs each control with
	/// one BaseMaterialData property in both directions. Adding a property means adding a control
	/// in Initialize and a line in both branches of UpdateDialogData.
	/// </summary>
	public class BaseMaterialDataPage : CyUserDialogPage {
		#region Constructors
		/// <summary>
		/// Initialize must run before anything else, because UpdateDialogData and the event handler
		/// read and write the control fields it creates.
		/// </summary>
		public BaseMaterialDataPage() {
			this.Initialize();
		}
		#endregion // Constructor

		#region Methods
		/// <summary>
		/// Disposes the components container only when called with disposing set to true, the path
		/// taken by an explicit Dispose, and only if it is set. Managed objects are left alone when
		/// the call comes from a finalizer. The base call comes last so the base page can release
		/// its own resources after this class's are gone.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing && (this.components != null)) {
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// With updateDialogData true, the control values are copied into the data object and
		/// DataValidated is returned. With false, the data object's values are copied into the
		/// controls and DialogUpdated is returned. A nested call made while a copy is running
		/// returns NoOperation, and DataInvalid is returned when Data is not a BaseMaterialData.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData) {
			// Writing a control can raise its change events. If one of them leads back here, this
			// check returns at once so that half-copied control values are not written back into
			// the data object.
			if (this.updatingDialogData) {
				return UpdateDialogDataResult.NoOperation;
			}
			// The as cast yields null both when Data is null and when it holds some other type, so
			// both cases end as DataInvalid and no control or property is touched.
			BaseMaterialData bmd = this.Data as BaseMaterialData;
			if (bmd == null) {
				return UpdateDialogDataResult.DataInvalid;
			}
			UpdateDialogDataResult result;
			// The flag is set before the first control or property is touched and is cleared again
			// just before returning, so it covers the whole copy in either direction.
			this.updatingDialogData = true;
			if (updateDialogData) {
				// Controls to data: each control's current value overwrites the matching property.
				// The values are taken as they stand, and range limits come only from the editors'
				// own MinValue and MaxValue.
				bmd.Name = this.nameTextBox.Text;
				bmd.TwoSided = this.twoSidedCheckBox.Checked;
				bmd.ReflectionMap = this.reflectionMapCheckBox.Checked;
				bmd.BaseTextureFile = this.baseTextureFilePicker.Path;
				bmd.BaseColor = this.baseColorSelector.Color;
				bmd.DiffuseIntensity = this.diffuseIntensityNumericEditor.Value;
				bmd.TextureMix = this.textureMixNumericEditor.Value;
				bmd.NormalMapFile = this.normalMapFilePicker.Path;
				bmd.NormalMapGain = this.normalMapGainNumericEditor.Value;
				bmd.Transparency = this.transparencyNumericEditor.Value;
				bmd.Refraction = this.refractionNumericEditor.Value;
				bmd.SpecularColor = this.specularColorSelector.Color;
				bmd.SpecularIntensity = this.specularIntensityNumericEditor.Value;
				bmd.Shininess = this.shininessNumericEditor.Value;
				bmd.IsReflective = this.isReflectiveCheckBox.Checked;
				bmd.EmissiveColor = this.emissiveColorSelector.Color;
				bmd.EmissiveIntensity = this.emissiveIntensityNumericEditor.Value;
				bmd.ScaleTexcoords = this.scaleTexcoordsCheckBox.Checked;
				// The combo box position is cast directly to the enum, so item n of
				// objectTypeComboBox must match PreviewObjectType value n. Reordering either the
				// resource items or the enum changes which preview object is stored.
				bmd.ObjectType = (PreviewObjectType)this.objectTypeComboBox.SelectedIndex;
				result = UpdateDialogDataResult.DataValidated;
			}
			else {
				// Data to controls: this is the reverse of the branch above. It fills the page
				// when a material is shown, and any change events these writes raise are absorbed
				// by the flag check at the top.
				this.nameTextBox.Text = bmd.Name;
				this.twoSidedCheckBox.Checked = bmd.TwoSided;
				this.reflectionMapCheckBox.Checked = bmd.ReflectionMap;
				this.baseTextureFilePicker.Path = bmd.BaseTextureFile;
				this.baseColorSelector.Color = bmd.BaseColor;
				this.diffuseIntensityNumericEditor.Value = bmd.DiffuseIntensity;
				this.textureMixNumericEditor.Value = bmd.TextureMix;
				this.normalMapFilePicker.Path = bmd.NormalMapFile;
				this.normalMapGainNumericEditor.Value = bmd.NormalMapGain;
				this.transparencyNumericEditor.Value = bmd.Transparency;
				this.refractionNumericEditor.Value = bmd.Refraction;
				this.specularColorSelector.Color = bmd.SpecularColor;
				this.specularIntensityNumericEditor.Value = bmd.SpecularIntensity;
				this.shininessNumericEditor.Value = bmd.Shininess;
				this.isReflectiveCheckBox.Checked = bmd.IsReflective;
				this.emissiveColorSelector.Color = bmd.EmissiveColor;
				this.emissiveIntensityNumericEditor.Value = bmd.EmissiveIntensity;
				this.scaleTexcoordsCheckBox.Checked = bmd.ScaleTexcoords;
				// Uses the same index-to-enum mapping as the write above, so the item shown is the
				// one at the enum's numeric value.
				this.objectTypeComboBox.SelectedIndex = (int)bmd.ObjectType;
				result = UpdateDialogDataResult.DialogUpdated;
			}
			// Clears the flag so that later calls can copy again. Until this line runs, every call
			// returns NoOperation.
			this.updatingDialogData = false;
			return result;
		}

		/// <summary>
		/// Handles a pick in the refraction examples combo box by writing the matching iors entry
		/// into the refraction editor. Only the editor changes here, and the data object gets the
		/// value on the next UpdateDialogData call that copies controls to data.
		/// </summary>
		private void OnIorExampleSelectedIndexChanged(object sender, EventArgs e) {
			int index = this.iorExamplesComboBox.SelectedIndex;
			// SelectedIndex is -1 when nothing is selected, and the combo box may hold more items
			// than the list has entries, so both ends are checked. For example, index 1 writes
			// 1.333, while index -1 or 14 and above changes nothing.
			if (index >= 0 && index < this.iors.Count) {
				this.refractionNumericEditor.Value = this.iors[index];
				// Passes the same sender and event arguments on to OnDialogPageChanged, so the
				// page reports a change only when a value was actually written.
				this.OnDialogPageChanged(sender, e);
			}
		}

		/// <summary>
		/// Creates every control, nests them in their group boxes, and applies resources and
		/// explicit settings. Layout is suspended and the numeric editors are held in BeginInit
		/// until all properties are set, so layout and value checks run once at the end rather than
		/// after each assignment.
		/// </summary>
		private void Initialize() {
			// Resources are looked up under this page's type, so each ApplyResources call below
			// sets the properties stored under the given name, such as text, location and size.
			System.ComponentModel.ComponentResourceManager resources = new ComponentResourceManager(typeof(BaseMaterialDataPage));
			this.generalGroupBox = new System.Windows.Forms.GroupBox();
			this.baseColorSelector = new ColorSelector();
			this.baseTextureFilePicker = new FilePicker();
			this.reflectionMapCheckBox = new System.Windows.Forms.CheckBox();
			this.textureMixNumericEditor = new NumericEditor();
			this.textureMixLabel = new System.Windows.Forms.Label();
			this.diffuseIntensityNumericEditor = new NumericEditor();
			this.baseTextureFileLabel = new System.Windows.Forms.Label();
			this.baseColorLabel = new System.Windows.Forms.Label();
			this.nameLabel = new System.Windows.Forms.Label();
			this.nameTextBox = new System.Windows.Forms.TextBox();
			this.twoSidedCheckBox = new System.Windows.Forms.CheckBox();
			this.diffuseIntensityLabel = new System.Windows.Forms.Label();
			this.specularGroupBox = new System.Windows.Forms.GroupBox();
			this.isReflectiveCheckBox = new System.Windows.Forms.CheckBox();
			this.shininessLabel = new System.Windows.Forms.Label();
			this.shininessNumericEditor = new NumericEditor();
			this.specularIntensityLabel = new System.Windows.Forms.Label();
			this.specularIntensityNumericEditor = new NumericEditor();
			this.specularColorLabel = new System.Windows.Forms.Label();
			this.specularColorSelector = new ColorSelector();
			this.ampGroupBox = new System.Windows.Forms.GroupBox();
			this.refractionLabel = new System.Windows.Forms.Label();
			this.iorExamplesComboBox = new System.Windows.Forms.ComboBox();
			this.refractionNumericEditor = new NumericEditor();
			this.transparencyNumericEditor = new NumericEditor();
			this.transparencyLabel = new System.Windows.Forms.Label();
			this.iorLabel = new System.Windows.Forms.Label();
			this.emissiveGroupBox = new System.Windows.Forms.GroupBox();
			this.emissiveColorSelector = new ColorSelector();
			this.emissiveColorLabel = new System.Windows.Forms.Label();
			this.emissiveIntensityNumericEditor = new NumericEditor();
			this.emissiveIntensityLabel = new System.Windows.Forms.Label();
			this.normalisationMapGroupBox = new System.Windows.Forms.GroupBox();
			this.normalMapFilePicker = new FilePicker();
			this.normalMapFileLabel = new System.Windows.Forms.Label();
			this.normalMapGainNumericEditor = new NumericEditor();
			this.normalMapGainLabel = new System.Windows.Forms.Label();
			this.previewSettingsGroupBox = new System.Windows.Forms.GroupBox();
			this.scaleTexcoordsCheckBox = new System.Windows.Forms.CheckBox();
			this.objectTypeLabel = new System.Windows.Forms.Label();
			this.objectTypeComboBox = new System.Windows.Forms.ComboBox();
			// Each SuspendLayout here has a matching ResumeLayout, and each BeginInit a matching
			// EndInit, near the end of this method. Dropping one half of a pair leaves that
			// control in its suspended state.
			this.generalGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.textureMixNumericEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.diffuseIntensityNumericEditor)).BeginInit();
			this.specularGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.shininessNumericEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.specularIntensityNumericEditor)).BeginInit();
			this.ampGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.refractionNumericEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.transparencyNumericEditor)).BeginInit();
			this.emissiveGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.emissiveIntensityNumericEditor)).BeginInit();
			this.normalisationMapGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.normalMapGainNumericEditor)).BeginInit();
			this.previewSettingsGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// generalGroupBox
			// 
			this.generalGroupBox.Controls.Add(this.baseColorSelector);
			// Adding the children before their group box is laid out lets the box's single layout
			// pass place them all.
			this.generalGroupBox.Controls.Add(this.baseTextureFilePicker);
			this.generalGroupBox.Controls.Add(this.reflectionMapCheckBox);
			this.generalGroupBox.Controls.Add(this.textureMixNumericEditor);
			this.generalGroupBox.Controls.Add(this.textureMixLabel);
			this.generalGroupBox.Controls.Add(this.diffuseIntensityNumericEditor);
			this.generalGroupBox.Controls.Add(this.baseTextureFileLabel);
			this.generalGroupBox.Controls.Add(this.baseColorLabel);
			this.generalGroupBox.Controls.Add(this.nameLabel);
			this.generalGroupBox.Controls.Add(this.nameTextBox);
			this.generalGroupBox.Controls.Add(this.twoSidedCheckBox);
			this.generalGroupBox.Controls.Add(this.diffuseIntensityLabel);
			// ApplyResources runs after the children are added, and only properties present in the
			// resource set are changed. Values assigned after this call override the resource
			// values.
			resources.ApplyResources(this.generalGroupBox, "generalGroupBox");
			this.generalGroupBox.Name = "generalGroupBox";
			this.generalGroupBox.TabStop = false;
			// 
			// baseColorSelector
			// 
			this.baseColorSelector.Color = System.Drawing.Color.White;
			// The colour is set before the resources are applied, so a resource colour under this
			// name would replace White.
			resources.ApplyResources(this.baseColorSelector, "baseColorSelector");
			this.baseColorSelector.Name = "baseColorSelector";
			// 
			// baseTextureFilePicker
			// 
			this.baseTextureFilePicker.BackColor = System.Drawing.SystemColors.Window;
			this.baseTextureFilePicker.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.baseTextureFilePicker.Cursor = System.Windows.Forms.Cursors.Hand;
			// Both file pickers are set to CyFileType.Image, and the chosen path reaches the data
			// object through the Path property in UpdateDialogData.
			this.baseTextureFilePicker.FileType = CyFileType.Image;
			resources.ApplyResources(this.baseTextureFilePicker, "baseTextureFilePicker");
			this.baseTextureFilePicker.Name = "baseTextureFilePicker";
			// 
			// reflectionMapCheckBox
			// 
			resources.ApplyResources(this.reflectionMapCheckBox, "reflectionMapCheckBox");
			this.reflectionMapCheckBox.Name = "reflectionMapCheckBox";
			// 
			// textureMixNumericEditor
			// 
			this.textureMixNumericEditor.BackColor = System.Drawing.Color.Transparent;
			this.textureMixNumericEditor.LabelWidth = 17;
			resources.ApplyResources(this.textureMixNumericEditor, "textureMixNumericEditor");
			// The range and starting value are assigned while the editor is still inside
			// BeginInit, so the value of 1 is not checked against a partly set range.
			this.textureMixNumericEditor.MaxValue = 1D;
			this.textureMixNumericEditor.Name = "textureMixNumericEditor";
			this.textureMixNumericEditor.Value = 1D;
			this.textureMixNumericEditor.ValueType = CyGUI.Controls.NumericValueType.Common;
			// 
			// textureMixLabel
			// 
			resources.ApplyResources(this.textureMixLabel, "textureMixLabel");
			this.textureMixLabel.Name = "textureMixLabel";
			// 
			// diffuseIntensityNumericEditor
			// 
			this.diffuseIntensityNumericEditor.BackColor = System.Drawing.Color.Transparent;
			this.diffuseIntensityNumericEditor.LabelWidth = 17;
			resources.ApplyResources(this.diffuseIntensityNumericEditor, "diffuseIntensityNumericEditor");
			this.diffuseIntensityNumericEditor.MaxValue = 1D;
			this.diffuseIntensityNumericEditor.Name = "diffuseIntensityNumericEditor";
			// The starting diffuse intensity of 0.6 lies within the 1 maximum set just above.
			// UpdateDialogData replaces it with the data object's value once a material is loaded.
			this.diffuseIntensityNumericEditor.Value = 0.6D;
			this.diffuseIntensityNumericEditor.ValueType = CyGUI.Controls.NumericValueType.Common;
			// 
			// baseTextureFileLabel
			// 
			resources.ApplyResources(this.baseTextureFileLabel, "baseTextureFileLabel");
			this.baseTextureFileLabel.Name = "baseTextureFileLabel";
			// 
			// baseColorLabel
			// 
			resources.ApplyResources(this.baseColorLabel, "baseColorLabel");
			this.baseColorLabel.Name = "baseColorLabel";
			// 
			// nameLabel
			// 
			resources.ApplyResources(this.nameLabel, "nameLabel");
			this.nameLabel.Name = "nameLabel";
			// 
			// nameTextBox
			// 
			resources.ApplyResources(this.nameTextBox, "nameTextBox");
			this.nameTextBox.Name = "nameTextBox";
			// 
			// twoSidedCheckBox
			// 
			resources.ApplyResources(this.twoSidedCheckBox, "twoSidedCheckBox");
			this.twoSidedCheckBox.Name = "twoSidedCheckBox";
			// 
			// diffuseIntensityLabel
			// 
			resources.ApplyResources(this.diffuseIntensityLabel, "diffuseIntensityLabel");
			this.diffuseIntensityLabel.Name = "diffuseIntensityLabel";
			// 
			// specularGroupBox
			// 
			this.specularGroupBox.Controls.Add(this.isReflectiveCheckBox);
			this.specularGroupBox.Controls.Add(this.shininessLabel);
			this.specularGroupBox.Controls.Add(this.shininessNumericEditor);
			this.specularGroupBox.Controls.Add(this.specularIntensityLabel);
			this.specularGroupBox.Controls.Add(this.specularIntensityNumericEditor);
			this.specularGroupBox.Controls.Add(this.specularColorLabel);
			this.specularGroupBox.Controls.Add(this.specularColorSelector);
			resources.ApplyResources(this.specularGroupBox, "specularGroupBox");
			this.specularGroupBox.Name = "specularGroupBox";
			this.specularGroupBox.TabStop = false;
			// 
			// isReflectiveCheckBox
			// 
			resources.ApplyResources(this.isReflectiveCheckBox, "isReflectiveCheckBox");
			this.isReflectiveCheckBox.Name = "isReflectiveCheckBox";
			// 
			// shininessLabel
			// 
			resources.ApplyResources(this.shininessLabel, "shininessLabel");
			this.shininessLabel.Name = "shininessLabel";
			// 
			// shininessNumericEditor
			// 
			this.shininessNumericEditor.BackColor = System.Drawing.Color.Transparent;
			this.shininessNumericEditor.LabelWidth = 17;
			resources.ApplyResources(this.shininessNumericEditor, "shininessNumericEditor");
			this.shininessNumericEditor.MaxValue = 1D;
			this.shininessNumericEditor.Name = "shininessNumericEditor";
			this.shininessNumericEditor.Value = 1D;
			this.shininessNumericEditor.ValueType = CyGUI.Controls.NumericValueType.Common;
			// 
			// specularIntensityLabel
			// 
			resources.ApplyResources(this.specularIntensityLabel, "specularIntensityLabel");
			this.specularIntensityLabel.Name = "specularIntensityLabel";
			// 
			// specularIntensityNumericEditor
			// 
			this.specularIntensityNumericEditor.BackColor = System.Drawing.Color.Transparent;
			this.specularIntensityNumericEditor.LabelWidth = 17;
			resources.ApplyResources(this.specularIntensityNumericEditor, "specularIntensityNumericEditor");
			// Specular intensity may go up to 2, while the other intensity editors on this page
			// stop at 1.
			this.specularIntensityNumericEditor.MaxValue = 2D;
			this.specularIntensityNumericEditor.Name = "specularIntensityNumericEditor";
			this.specularIntensityNumericEditor.Value = 1D;
			this.specularIntensityNumericEditor.ValueType = CyGUI.Controls.NumericValueType.Common;
			// 
			// specularColorLabel
			// 
			resources.ApplyResources(this.specularColorLabel, "specularColorLabel");
			this.specularColorLabel.Name = "specularColorLabel";
			// 
			// specularColorSelector
			// 
			this.specularColorSelector.Color = System.Drawing.Color.White;
			resources.ApplyResources(this.specularColorSelector, "specularColorSelector");
			this.specularColorSelector.Name = "specularColorSelector";
			// 
			// ampGroupBox
			// 
			this.ampGroupBox.Controls.Add(this.refractionLabel);
			this.ampGroupBox.Controls.Add(this.iorExamplesComboBox);
			this.ampGroupBox.Controls.Add(this.refractionNumericEditor);
			this.ampGroupBox.Controls.Add(this.transparencyNumericEditor);
			this.ampGroupBox.Controls.Add(this.transparencyLabel);
			this.ampGroupBox.Controls.Add(this.iorLabel);
			resources.ApplyResources(this.ampGroupBox, "ampGroupBox");
			this.ampGroupBox.Name = "ampGroupBox";
			this.ampGroupBox.TabStop = false;
			// 
			// refractionLabel
			// 
			resources.ApplyResources(this.refractionLabel, "refractionLabel");
			this.refractionLabel.Name = "refractionLabel";
			// 
			// iorExamplesComboBox
			// 
			this.iorExamplesComboBox.FormattingEnabled = true;
			resources.ApplyResources(this.iorExamplesComboBox, "iorExamplesComboBox");
			this.iorExamplesComboBox.Name = "iorExamplesComboBox";
			// This is the only event handler wired in this method. Every selection change in the
			// examples box goes through the bounds check in OnIorExampleSelectedIndexChanged.
			this.iorExamplesComboBox.SelectedIndexChanged += new System.EventHandler(this.OnIorExampleSelectedIndexChanged);
			// 
			// refractionNumericEditor
			// 
			this.refractionNumericEditor.BackColor = System.Drawing.Color.Transparent;
			// Eight decimal places let example values such as 1.333 or 1.631 appear exactly as
			// listed in iors.
			this.refractionNumericEditor.DecimalPlaces = 8;
			this.refractionNumericEditor.LabelWidth = 0;
			resources.ApplyResources(this.refractionNumericEditor, "refractionNumericEditor");
			this.refractionNumericEditor.MaxValue = 5D;
			// The range 1 to 5 covers every entry in iors, whose values run from 1.333 to 1.7, so
			// a picked example always fits the editor.
			this.refractionNumericEditor.MinValue = 1D;
			this.refractionNumericEditor.Name = "refractionNumericEditor";
			this.refractionNumericEditor.Value = 1D;
			// 
			// transparencyNumericEditor
			// 
			this.transparencyNumericEditor.BackColor = System.Drawing.Color.Transparent;
			this.transparencyNumericEditor.LabelWidth = 17;
			resources.ApplyResources(this.transparencyNumericEditor, "transparencyNumericEditor");
			this.transparencyNumericEditor.MaxValue = 1D;
			this.transparencyNumericEditor.Name = "transparencyNumericEditor";
			this.transparencyNumericEditor.Value = 1D;
			this.transparencyNumericEditor.ValueType = CyGUI.Controls.NumericValueType.Common;
			// 
			// transparencyLabel
			// 
			resources.ApplyResources(this.transparencyLabel, "transparencyLabel");
			this.transparencyLabel.Name = "transparencyLabel";
			// 
			// iorLabel
			// 
			resources.ApplyResources(this.iorLabel, "iorLabel");
			this.iorLabel.Name = "iorLabel";
			// 
			// emissiveGroupBox
			// 
			this.emissiveGroupBox.Controls.Add(this.emissiveColorSelector);
			this.emissiveGroupBox.Controls.Add(this.emissiveColorLabel);
			this.emissiveGroupBox.Controls.Add(this.emissiveIntensityNumericEditor);
			this.emissiveGroupBox.Controls.Add(this.emissiveIntensityLabel);
			resources.ApplyResources(this.emissiveGroupBox, "emissiveGroupBox");
			this.emissiveGroupBox.Name = "emissiveGroupBox";
			this.emissiveGroupBox.TabStop = false;
			// 
			// emissiveColorSelector
			// 
			this.emissiveColorSelector.Color = System.Drawing.Color.White;
			resources.ApplyResources(this.emissiveColorSelector, "emissiveColorSelector");
			this.emissiveColorSelector.Name = "emissiveColorSelector";
			// 
			// emissiveColorLabel
			// 
			resources.ApplyResources(this.emissiveColorLabel, "emissiveColorLabel");
			this.emissiveColorLabel.Name = "emissiveColorLabel";
			// 
			// emissiveIntensityNumericEditor
			// 
			this.emissiveIntensityNumericEditor.BackColor = System.Drawing.Color.Transparent;
			this.emissiveIntensityNumericEditor.LabelWidth = 17;
			resources.ApplyResources(this.emissiveIntensityNumericEditor, "emissiveIntensityNumericEditor");
			this.emissiveIntensityNumericEditor.MaxValue = 1D;
			this.emissiveIntensityNumericEditor.Name = "emissiveIntensityNumericEditor";
			this.emissiveIntensityNumericEditor.Value = 1D;
			this.emissiveIntensityNumericEditor.ValueType = CyGUI.Controls.NumericValueType.Common;
			// 
			// emissiveIntensityLabel
			// 
			resources.ApplyResources(this.emissiveIntensityLabel, "emissiveIntensityLabel");
			this.emissiveIntensityLabel.Name = "emissiveIntensityLabel";
			// 
			// normalisationMapGroupBox
			// 
			this.normalisationMapGroupBox.Controls.Add(this.normalMapFilePicker);
			this.normalisationMapGroupBox.Controls.Add(this.normalMapFileLabel);
			this.normalisationMapGroupBox.Controls.Add(this.normalMapGainNumericEditor);
			this.normalisationMapGroupBox.Controls.Add(this.normalMapGainLabel);
			resources.ApplyResources(this.normalisationMapGroupBox, "normalisationMapGroupBox");
			this.normalisationMapGroupBox.Name = "normalisationMapGroupBox";
			this.normalisationMapGroupBox.TabStop = false;
			// 
			// normalMapFilePicker
			// 
			this.normalMapFilePicker.BackColor = System.Drawing.SystemColors.Window;
			this.normalMapFilePicker.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.normalMapFilePicker.Cursor = System.Windows.Forms.Cursors.Hand;
			this.normalMapFilePicker.FileType = CyFileType.Image;
			resources.ApplyResources(this.normalMapFilePicker, "normalMapFilePicker");
			this.normalMapFilePicker.Name = "normalMapFilePicker";
			// 
			// normalMapFileLabel
			// 
			resources.ApplyResources(this.normalMapFileLabel, "normalMapFileLabel");
			this.normalMapFileLabel.Name = "normalMapFileLabel";
			// 
			// normalMapGainNumericEditor
			// 
			this.normalMapGainNumericEditor.BackColor = System.Drawing.Color.Transparent;
			this.normalMapGainNumericEditor.LabelWidth = 17;
			resources.ApplyResources(this.normalMapGainNumericEditor, "normalMapGainNumericEditor");
			this.normalMapGainNumericEditor.MaxValue = 1D;
			// The normal map gain is the only editor here with a negative lower bound, so it
			// accepts values from -1 up to 1.
			this.normalMapGainNumericEditor.MinValue = -1D;
			this.normalMapGainNumericEditor.Name = "normalMapGainNumericEditor";
			this.normalMapGainNumericEditor.Value = 1D;
			this.normalMapGainNumericEditor.ValueType = CyGUI.Controls.NumericValueType.Common;
			// 
			// normalMapGainLabel
			// 
			resources.ApplyResources(this.normalMapGainLabel, "normalMapGainLabel");
			this.normalMapGainLabel.Name = "normalMapGainLabel";
			// 
			// previewSettingsGroupBox
			// 
			this.previewSettingsGroupBox.Controls.Add(this.scaleTexcoordsCheckBox);
			this.previewSettingsGroupBox.Controls.Add(this.objectTypeLabel);
			this.previewSettingsGroupBox.Controls.Add(this.objectTypeComboBox);
			resources.ApplyResources(this.previewSettingsGroupBox, "previewSettingsGroupBox");
			this.previewSettingsGroupBox.Name = "previewSettingsGroupBox";
			this.previewSettingsGroupBox.TabStop = false;
			// 
			// scaleTexcoordsCheckBox
			// 
			resources.ApplyResources(this.scaleTexcoordsCheckBox, "scaleTexcoordsCheckBox");
			this.scaleTexcoordsCheckBox.Name = "scaleTexcoordsCheckBox";
			// 
			// objectTypeLabel
			// 
			resources.ApplyResources(this.objectTypeLabel, "objectTypeLabel");
			this.objectTypeLabel.Name = "objectTypeLabel";
			// 
			// objectTypeComboBox
			// 
			this.objectTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.objectTypeComboBox.FormattingEnabled = true;
			// The four item texts come from the resources in this order, giving indices 0 to 3.
			// UpdateDialogData casts these indices to PreviewObjectType, so the order must match
			// the enum.
			this.objectTypeComboBox.Items.AddRange(new object[] {
            resources.GetString("objectTypeComboBox.Items"),
            resources.GetString("objectTypeComboBox.Items1"),
            resources.GetString("objectTypeComboBox.Items2"),
            resources.GetString("objectTypeComboBox.Items3")});
			resources.ApplyResources(this.objectTypeComboBox, "objectTypeComboBox");
			this.objectTypeComboBox.Name = "objectTypeComboBox";
			// 
			// BaseMaterialDataPage
			// 
			this.Controls.Add(this.previewSettingsGroupBox);
			this.Controls.Add(this.normalisationMapGroupBox);
			this.Controls.Add(this.specularGroupBox);
			this.Controls.Add(this.ampGroupBox);
			this.Controls.Add(this.emissiveGroupBox);
			this.Controls.Add(this.generalGroupBox);
			this.Name = "BaseMaterialDataPage";
			// The page's own resources are applied after all its children are added, so its size
			// and any scaling settings take effect on the complete set of controls.
			resources.ApplyResources(this, "$this");
			// Layout resumes in the same group order in which it was suspended.
			// ResumeLayout(false) defers the layout pass, and PerformLayout then runs it once with
			// every property in place.
			this.generalGroupBox.ResumeLayout(false);
			this.generalGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.textureMixNumericEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.diffuseIntensityNumericEditor)).EndInit();
			this.specularGroupBox.ResumeLayout(false);
			this.specularGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.shininessNumericEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.specularIntensityNumericEditor)).EndInit();
			this.ampGroupBox.ResumeLayout(false);
			this.ampGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.refractionNumericEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.transparencyNumericEditor)).EndInit();
			this.emissiveGroupBox.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.emissiveIntensityNumericEditor)).EndInit();
			this.normalisationMapGroupBox.ResumeLayout(false);
			this.normalisationMapGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.normalMapGainNumericEditor)).EndInit();
			this.previewSettingsGroupBox.ResumeLayout(false);
			this.previewSettingsGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			// The page's own layout is resumed last, after every group box and editor has been
			// ended and laid out.
			this.ResumeLayout(false);
		}
		#endregion // Methods

		#region Fields
		/// <summary>
		/// The control fields are created only in Initialize and are read by UpdateDialogData and
		/// the event handler. Each one is null until the constructor has run.
		/// </summary>
		private GroupBox generalGroupBox;
		private Label nameLabel;
		private TextBox nameTextBox;
		private CheckBox twoSidedCheckBox;
		private Label baseColorLabel;
		private Label baseTextureFileLabel;
		private ColorSelector baseColorSelector;
		private NumericEditor diffuseIntensityNumericEditor;
		private Label diffuseIntensityLabel;
		private GroupBox specularGroupBox;
		private CheckBox isReflectiveCheckBox;
		private Label shininessLabel;
		private NumericEditor shininessNumericEditor;
		private Label specularIntensityLabel;
		private NumericEditor specularIntensityNumericEditor;
		private Label specularColorLabel;
		private ColorSelector specularColorSelector;
		private GroupBox ampGroupBox;
		private NumericEditor refractionNumericEditor;
		private NumericEditor transparencyNumericEditor;
		private Label transparencyLabel;
		private Label iorLabel;
		private Label textureMixLabel;
		private NumericEditor textureMixNumericEditor;
		private CheckBox reflectionMapCheckBox;
		private FilePicker baseTextureFilePicker;
		private GroupBox emissiveGroupBox;
		private ColorSelector emissiveColorSelector;
		private Label emissiveColorLabel;
		private NumericEditor emissiveIntensityNumericEditor;
		private Label emissiveIntensityLabel;
		private GroupBox normalisationMapGroupBox;
		private Label normalMapGainLabel;
		private NumericEditor normalMapGainNumericEditor;
		private Label normalMapFileLabel;
		private FilePicker normalMapFilePicker;
		private GroupBox previewSettingsGroupBox;
		private Label objectTypeLabel;
		private ComboBox objectTypeComboBox;
		private ComboBox iorExamplesComboBox;
		private Label refractionLabel;

		private CheckBox scaleTexcoordsCheckBox;
		/// <summary>
		/// Dispose disposes this container only when it is not null.
		/// </summary>
		private IContainer components;

		/// <summary>
		/// Entry n is the refraction value for item n of iorExamplesComboBox, so the list and the
		/// combo box items must stay in the same order. Lookup is only by index, so the repeated
		/// 1.36 is allowed, and the 14 entries give valid indices 0 to 13.
		/// </summary>
		private readonly List<double> iors = new List<double> {
			1.36,
			1.333,
			1.36,
			1.631,
			1.49,
			1.467,
			1.39,
			1.458, 1.544, 1.551, 1.476,
			1.55, 1.7, 1.553
		};
		private const string iorsRes = "Iors";
		#endregion // Fields
	}
}
