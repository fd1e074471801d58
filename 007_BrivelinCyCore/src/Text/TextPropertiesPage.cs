/*
 * Dialog page that edits a TextProperties object through a rich text editor. UpdateDialogData
 * moves text and angle into the data or back into the editor. When the dialog data also holds a
 * ChildTextProperties, its AutoText flag disables the editor and its AutoPlace flag disables the
 * position controls. Both stay current through that object's change events.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Collections;


namespace Brivelin.CyCore.Text
{
	public class TextPropertiesPage : CyUserDialogPage
	{
		private RichTextEdit richTextEdit;
		private Container components = null;

		public TextPropertiesPage()
		{
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Writing to the data sets Text first, which recounts lines, then overrides LineCount with
		/// the editor's line array length. The guard flag makes a nested call return NoOperation.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;

			TextProperties dialogData = Data as TextProperties;
			if (dialogData == null)
				return UpdateDialogDataResult.DataInvalid;

			updatingDialogData = true;
			UpdateDialogDataResult res;

			if (updateDialogData)
			{
				dialogData.Text = richTextEdit.TextBox.Text;
				dialogData.LineCount = richTextEdit.TextBox.Lines.Length;

				dialogData.Angle = richTextEdit.TextAngle;

				res = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				richTextEdit.SetText(dialogData.Text, dialogData.TextData);

				richTextEdit.TextAngle = dialogData.Angle;

				res = UpdateDialogDataResult.DialogUpdated;
			}

			updatingDialogData = false;

			return res;
		}

		#region  CyDialogPage overrides

		/// <summary>
		/// Subscribes to both child flags and applies their current state immediately, before base
		/// initialization runs.
		/// </summary>
		protected override void OnInitDialogPage(Object sender, CyInitDialogEventArgs e)
		{
			ChildTextProperties childTextProps = GetChildTextProperties();
			if (childTextProps != null)
			{
				childTextProps.AutoPlaceChanged += new EventHandler(OnAutoPlaceOrTextChanged);
				childTextProps.AutoTextChanged += new EventHandler(OnAutoPlaceOrTextChanged);

				OnAutoPlaceOrTextChanged(childTextProps);
			}

			base.OnInitDialogPage(sender, e);
		}
		protected override void OnFinishingDialogPage(Object sender, CyFinishDialogEventArgs e)
		{
			// Only an OK result runs the page-changed handling before the base finishes the page.
			if (e.Result == DialogResult.OK)
				OnDialogPageChanged(sender, null);

			base.OnFinishingDialogPage(sender, e);
		}
		#endregion

		#region  Event handlers

		private void OnAutoPlaceOrTextChanged(Object sender, EventArgs e)
		{
			OnAutoPlaceOrTextChanged(sender as ChildTextProperties);
		}
		#endregion

		#region  Helper methods

		/// <summary>
		/// Returns the first ChildTextProperties among the dialog data objects. Returns null when
		/// the data is not TextProperties or none is present.
		/// </summary>
		private ChildTextProperties GetChildTextProperties()
		{
			TextProperties dialogData = Data as TextProperties;
			if (dialogData != null)
			{
				if (dialogData.DialogDataObjects != null)
				{
					foreach (object o in dialogData.DialogDataObjects)
					{
						if (o is ChildTextProperties)
							return o as ChildTextProperties;
					}
				}
			}

			return null;
		}
		private void OnAutoPlaceOrTextChanged(ChildTextProperties childTextProps)
		{
			if (childTextProps == null)
				return;

			richTextEdit.Enabled = !childTextProps.AutoText;

			richTextEdit.TextPositionControlsEnabled = !childTextProps.AutoPlace;
		}
		#endregion

		#region  Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TextPropertiesPage));
			this.richTextEdit = new Brivelin.CyGUI.Controls.RichTextEdit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// richTextEdit
			// 
			resources.ApplyResources(this.richTextEdit, "richTextEdit");
			this.richTextEdit.Name = "richTextEdit";
			this.richTextEdit.TextAngle = 0.017453292519943295D;
			// 
			// TextPropertiesPage
			// 
			this.Controls.Add(this.richTextEdit);
			this.Name = "TextPropertiesPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
