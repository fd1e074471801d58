/*
 * Dialog page with two check boxes that mirror the AutoPlace and AutoText flags of the
 * ChildTextProperties set as its data. Each UpdateDialogData call moves values one way only: from
 * the boxes into the data, or from the data into the boxes. It returns DataInvalid when the data
 * is of another type.
 */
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
	/// <summary>
	/// Represents a ModifyChildText page.
	/// </summary>
	public class ChildTextPropertiesPage : CyUserDialogPage
	{
		private CheckBox checkBoxAutoPlace;
		private CheckBox checkBoxAutoText;
		private Container components = null;

		public ChildTextPropertiesPage()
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
		/// The updatingDialogData guard makes a nested call return NoOperation until this one
		/// finishes. Assigning AutoPlace or AutoText can raise change events while the flag is set.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (updatingDialogData)
				return UpdateDialogDataResult.NoOperation;

			ChildTextProperties dialogData = Data as ChildTextProperties;
			if (dialogData == null)
				return UpdateDialogDataResult.DataInvalid;

			updatingDialogData = true;
			UpdateDialogDataResult res;

			if (updateDialogData)
			{
				dialogData.AutoPlace = checkBoxAutoPlace.Checked;
				dialogData.AutoText = checkBoxAutoText.Checked;

				res = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				checkBoxAutoPlace.Checked = dialogData.AutoPlace;
				checkBoxAutoText.Checked = dialogData.AutoText;

				res = UpdateDialogDataResult.DialogUpdated;
			}

			updatingDialogData = false;

			return res;
		}

		#region  Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChildTextPropertiesPage));
			this.checkBoxAutoPlace = new System.Windows.Forms.CheckBox();
			this.checkBoxAutoText = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// checkBoxAutoPlace
			// 
			resources.ApplyResources(this.checkBoxAutoPlace, "checkBoxAutoPlace");
			this.checkBoxAutoPlace.Name = "checkBoxAutoPlace";
			this.checkBoxAutoPlace.UseVisualStyleBackColor = true;
			// 
			// checkBoxAutoText
			// 
			resources.ApplyResources(this.checkBoxAutoText, "checkBoxAutoText");
			this.checkBoxAutoText.Name = "checkBoxAutoText";
			this.checkBoxAutoText.UseVisualStyleBackColor = true;
			// 
			// ChildTextPropertiesPage
			// 
			this.Controls.Add(this.checkBoxAutoText);
			this.Controls.Add(this.checkBoxAutoPlace);
			this.Name = "ChildTextPropertiesPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
