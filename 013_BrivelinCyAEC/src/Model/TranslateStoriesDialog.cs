/*
 * Shows a dialog with two labels and one checkbox that starts checked, whose state callers read
 * through Translate; texts and layout come from the resources stored for this class.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Model
{
	public class TranslateStoriesDialog : CyDialog
	{
		private Label labelTranslate;
		private Label labelReplace;
		private CheckBox checkBoxTranslate;
		private Container components = null;

		public TranslateStoriesDialog()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Frees the component container only when disposing explicitly, then always calls the base
		/// disposal.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		public bool Translate
		{
			get { return checkBoxTranslate.Checked; }
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof (TranslateStoriesDialog));
			this.labelTranslate = new System.Windows.Forms.Label();
			this.labelReplace = new System.Windows.Forms.Label();
			this.checkBoxTranslate = new System.Windows.Forms.CheckBox();
			this.SuspendLayout();

			resources.ApplyResources(this.labelTranslate, "labelTranslate");
			this.labelTranslate.Name = "labelTranslate";

			this.labelReplace.BackColor = System.Drawing.SystemColors.Control;
			this.labelReplace.ForeColor = System.Drawing.SystemColors.HotTrack;
			resources.ApplyResources(this.labelReplace, "labelReplace");
			this.labelReplace.Name = "labelReplace";

			resources.ApplyResources(this.checkBoxTranslate, "checkBoxTranslate");
			this.checkBoxTranslate.Checked = true;
			this.checkBoxTranslate.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxTranslate.Name = "checkBoxTranslate";
			this.checkBoxTranslate.UseVisualStyleBackColor = true;

			this.Controls.Add(this.checkBoxTranslate);
			this.Controls.Add(this.labelReplace);
			this.Controls.Add(this.labelTranslate);
			this.Name = "TranslateStoriesDialog";
			resources.ApplyResources(this, "$this");
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
