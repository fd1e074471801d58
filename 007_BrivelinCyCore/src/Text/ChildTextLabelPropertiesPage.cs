/*
 * Lets the user edit a child text label's settings in a dialog page. The settings cover which of
 * item text, separator and item description are shown, whether item text and description are
 * filled in automatically or typed, and which label style is picked from an image combo box.
 * UpdateDialogData moves values between the ChildTextLabelProperties held in Data and the
 * controls, in either direction, and then refreshes which controls are enabled. OnInitDialogPage
 * hands the line and fill previews the label's LineProps and FillProps objects before the base
 * page initializes.
 */
namespace Brivelin.CyCore.Text
{
	using System.ComponentModel;
	using System.Windows.Forms;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo3D;

	using Brivelin.CyGUI.Drawing;

	public class ChildTextLabelPropertiesPage : CyUserDialogPage
	{
		private System.Windows.Forms.GroupBox groupBoxItemText;
		private System.Windows.Forms.CheckBox checkBoxShowItemText;
		private System.Windows.Forms.CheckBox checkBoxAutoItemDescription;
		private System.Windows.Forms.TextBox textBoxItemDescription;
		private System.Windows.Forms.CheckBox checkBoxShowItemDescription;
		private System.Windows.Forms.TextBox textBoxSeparator;
		private System.Windows.Forms.CheckBox checkBoxShowSeparator;
		private System.Windows.Forms.TextBox textBoxItemText;
		private System.Windows.Forms.CheckBox checkBoxAutoItemText;
		private GroupBox groupBoxLabel;
		private LabelTypeComboBox comboBoxStyle;
		private Label label1;
		private Label label2;
		private Label label3;
		private FillPropertiesPreview fillPropertiesPreview;
		private LinePropertiesPreview linePropertiesPreview;
		private System.ComponentModel.Container components = null;

		public ChildTextLabelPropertiesPage()
		{
			InitializeComponent();
			// Must run after InitializeComponent, which creates comboBoxStyle; it clears the
			// combo's items and refills them in the order PlainText, BaseLine, RoundBoxItemText,
			// RoundBox, Rect.
			comboBoxStyle.InitializeContent();
		}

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

		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			ChildTextLabelProperties textLabelProperties = Data as ChildTextLabelProperties;

			if (textLabelProperties != null)
			{
				// Skipped when Data is not a ChildTextLabelProperties, which leaves the previews
				// without line or fill properties.
				linePropertiesPreview.LineProperties = textLabelProperties.LineProps;
				fillPropertiesPreview.FillProperties = textLabelProperties.FillProps;
			}

			base.OnInitDialogPage(sender, e);
		}

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Re-entry guard: any call made while the flag is set returns NoOperation without
			// touching the data or the controls.
			if (updatingDialogData)
			{
				return UpdateDialogDataResult.NoOperation;
			}

			ChildTextLabelProperties textLabelProperties = Data as ChildTextLabelProperties;

			if (textLabelProperties == null)
			{
				return UpdateDialogDataResult.DataTypeInvalid;
			}

			updatingDialogData = true;

			UpdateDialogDataResult result;

			// True copies the controls into the properties and reports DataValidated; false loads
			// the controls from the properties and reports DialogUpdated.
			if (updateDialogData)
			{
				textLabelProperties.ShowItemText = this.checkBoxShowItemText.Checked;
				textLabelProperties.AutoItemText = this.checkBoxAutoItemText.Checked;
				textLabelProperties.ItemText = this.textBoxItemText.Text;
				textLabelProperties.ShowSeparator = this.checkBoxShowSeparator.Checked;
				textLabelProperties.Separator = this.textBoxSeparator.Text;
				textLabelProperties.ShowItemDescription = this.checkBoxShowItemDescription.Checked;
				textLabelProperties.AutoItemDescription = this.checkBoxAutoItemDescription.Checked;
				textLabelProperties.ItemDescription = this.textBoxItemDescription.Text;
				// The combo index is cast straight to the enum, so the combo's item order must
				// follow the enum's numeric values.
				textLabelProperties.LabelType = (ChildTextLabelType)this.comboBoxStyle.SelectedIndex;

				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				this.checkBoxShowItemText.Checked = textLabelProperties.ShowItemText;
				this.textBoxItemText.Text = textLabelProperties.ItemText;
				this.checkBoxAutoItemText.Checked = textLabelProperties.AutoItemText;
				this.checkBoxShowSeparator.Checked = textLabelProperties.ShowSeparator;
				this.textBoxSeparator.Text = textLabelProperties.Separator;
				this.checkBoxShowItemDescription.Checked = textLabelProperties.ShowItemDescription;
				this.textBoxItemDescription.Text = textLabelProperties.ItemDescription;
				this.checkBoxAutoItemDescription.Checked = textLabelProperties.AutoItemDescription;
				this.comboBoxStyle.SelectedIndex = (int)textLabelProperties.LabelType;

				result = UpdateDialogDataResult.DialogUpdated;
			}

			// Runs in both directions, so the enabled states match the check boxes and style that
			// were just written.
			UpdateEnabling();

			updatingDialogData = false;

			return result;
		}

		private void UpdateEnabling()
		{
			// A text box is editable only when its part is shown and not generated automatically;
			// for example, Show checked and Auto checked gives false.
			textBoxItemText.Enabled = checkBoxShowItemText.Checked && !checkBoxAutoItemText.Checked;
			textBoxSeparator.Enabled = checkBoxShowSeparator.Checked;
			textBoxItemDescription.Enabled = checkBoxShowItemDescription.Checked && !checkBoxAutoItemDescription.Checked;
			// Indices 2 to 4 are RoundBoxItemText, RoundBox and Rect. PlainText (0), BaseLine (1)
			// and no selection (-1) disable label1 and both previews.
			bool showLineAndFill = comboBoxStyle.SelectedIndex > 1;
			label1.Enabled = showLineAndFill;
			fillPropertiesPreview.Enabled = showLineAndFill;
			linePropertiesPreview.Enabled = showLineAndFill;
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChildTextLabelPropertiesPage));
			this.groupBoxItemText = new System.Windows.Forms.GroupBox();
			this.checkBoxAutoItemDescription = new System.Windows.Forms.CheckBox();
			this.textBoxItemDescription = new System.Windows.Forms.TextBox();
			this.checkBoxShowItemDescription = new System.Windows.Forms.CheckBox();
			this.textBoxSeparator = new System.Windows.Forms.TextBox();
			this.checkBoxShowSeparator = new System.Windows.Forms.CheckBox();
			this.textBoxItemText = new System.Windows.Forms.TextBox();
			this.checkBoxAutoItemText = new System.Windows.Forms.CheckBox();
			this.checkBoxShowItemText = new System.Windows.Forms.CheckBox();
			this.groupBoxLabel = new System.Windows.Forms.GroupBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.fillPropertiesPreview = new FillPropertiesPreview();
			this.linePropertiesPreview = new LinePropertiesPreview();
			this.comboBoxStyle = new LabelTypeComboBox();
			this.groupBoxItemText.SuspendLayout();
			this.groupBoxLabel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBoxItemText
			// 
			this.groupBoxItemText.Controls.Add(this.checkBoxAutoItemDescription);
			this.groupBoxItemText.Controls.Add(this.textBoxItemDescription);
			this.groupBoxItemText.Controls.Add(this.checkBoxShowItemDescription);
			this.groupBoxItemText.Controls.Add(this.textBoxSeparator);
			this.groupBoxItemText.Controls.Add(this.checkBoxShowSeparator);
			this.groupBoxItemText.Controls.Add(this.textBoxItemText);
			this.groupBoxItemText.Controls.Add(this.checkBoxAutoItemText);
			this.groupBoxItemText.Controls.Add(this.checkBoxShowItemText);
			resources.ApplyResources(this.groupBoxItemText, "groupBoxItemText");
			this.groupBoxItemText.Name = "groupBoxItemText";
			this.groupBoxItemText.TabStop = false;
			// 
			// checkBoxAutoItemDescription
			// 
			resources.ApplyResources(this.checkBoxAutoItemDescription, "checkBoxAutoItemDescription");
			this.checkBoxAutoItemDescription.Name = "checkBoxAutoItemDescription";
			this.checkBoxAutoItemDescription.UseVisualStyleBackColor = true;
			// 
			// textBoxItemDescription
			// 
			resources.ApplyResources(this.textBoxItemDescription, "textBoxItemDescription");
			this.textBoxItemDescription.Name = "textBoxItemDescription";
			// 
			// checkBoxShowItemDescription
			// 
			resources.ApplyResources(this.checkBoxShowItemDescription, "checkBoxShowItemDescription");
			this.checkBoxShowItemDescription.Name = "checkBoxShowItemDescription";
			this.checkBoxShowItemDescription.UseVisualStyleBackColor = true;
			// 
			// textBoxSeparator
			// 
			resources.ApplyResources(this.textBoxSeparator, "textBoxSeparator");
			this.textBoxSeparator.Name = "textBoxSeparator";
			// 
			// checkBoxShowSeparator
			// 
			resources.ApplyResources(this.checkBoxShowSeparator, "checkBoxShowSeparator");
			this.checkBoxShowSeparator.Name = "checkBoxShowSeparator";
			this.checkBoxShowSeparator.UseVisualStyleBackColor = true;
			// 
			// textBoxItemText
			// 
			resources.ApplyResources(this.textBoxItemText, "textBoxItemText");
			this.textBoxItemText.Name = "textBoxItemText";
			// 
			// checkBoxAutoItemText
			// 
			resources.ApplyResources(this.checkBoxAutoItemText, "checkBoxAutoItemText");
			this.checkBoxAutoItemText.Name = "checkBoxAutoItemText";
			this.checkBoxAutoItemText.UseVisualStyleBackColor = true;
			// 
			// checkBoxShowItemText
			// 
			resources.ApplyResources(this.checkBoxShowItemText, "checkBoxShowItemText");
			this.checkBoxShowItemText.Name = "checkBoxShowItemText";
			this.checkBoxShowItemText.UseVisualStyleBackColor = true;
			// 
			// groupBoxLabel
			// 
			this.groupBoxLabel.Controls.Add(this.label1);
			this.groupBoxLabel.Controls.Add(this.label2);
			this.groupBoxLabel.Controls.Add(this.label3);
			this.groupBoxLabel.Controls.Add(this.fillPropertiesPreview);
			this.groupBoxLabel.Controls.Add(this.linePropertiesPreview);
			this.groupBoxLabel.Controls.Add(this.comboBoxStyle);
			resources.ApplyResources(this.groupBoxLabel, "groupBoxLabel");
			this.groupBoxLabel.Name = "groupBoxLabel";
			this.groupBoxLabel.TabStop = false;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// fillPropertiesPreview
			// 
			this.fillPropertiesPreview.Cursor = System.Windows.Forms.Cursors.Hand;
			this.fillPropertiesPreview.FillProperties = null;
			resources.ApplyResources(this.fillPropertiesPreview, "fillPropertiesPreview");
			this.fillPropertiesPreview.Name = "fillPropertiesPreview";
			// 
			// linePropertiesPreview
			// 
			this.linePropertiesPreview.Cursor = System.Windows.Forms.Cursors.Hand;
			resources.ApplyResources(this.linePropertiesPreview, "linePropertiesPreview");
			this.linePropertiesPreview.Name = "linePropertiesPreview";
			// 
			// comboBoxStyle
			// 
			this.comboBoxStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
			this.comboBoxStyle.DropDownHeight = 120;
			this.comboBoxStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxStyle.FormattingEnabled = true;
			resources.ApplyResources(this.comboBoxStyle, "comboBoxStyle");
			this.comboBoxStyle.Name = "comboBoxStyle";
			// 
			// ChildTextLabelPropertiesPage
			// 
			this.Controls.Add(this.groupBoxLabel);
			this.Controls.Add(this.groupBoxItemText);
			this.Name = "ChildTextLabelPropertiesPage";
			resources.ApplyResources(this, "$this");
			this.groupBoxItemText.ResumeLayout(false);
			this.groupBoxItemText.PerformLayout();
			this.groupBoxLabel.ResumeLayout(false);
			this.groupBoxLabel.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
	}
}
