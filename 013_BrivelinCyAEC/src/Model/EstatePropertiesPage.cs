/*
 * Builds a dialog page with one labelled text box for an estate's name, and copies that name
 * between the box and the EstateProperties object held in the page's Data. The constructor lays
 * out the controls in code, with the same names, positions and sizes as the building page's
 * InitializeComponent. UpdateDialogData copies in one direction per call and uses the inherited
 * updatingDialogData flag to refuse a nested call.
 */
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyAEC.Model
{
    /// <summary>
    /// Dialog page of an estate's properties: its name (as the building's page shows the building's).
    /// </summary>
    public class EstatePropertiesPage : CyUserDialogPage
    {
        private UltraGroupBox groupBox;
        private Label labelName;
        private UltraTextEditor textName;

        public EstatePropertiesPage()
        {
            // The controls are created and placed here rather than in an InitializeComponent, and
            // no components container is made.
            this.groupBox = new UltraGroupBox();
            this.labelName = new Label();
            this.textName = new UltraTextEditor();
            this.groupBox.SuspendLayout();
            this.SuspendLayout();
            this.labelName.Name = "labelName";
            this.labelName.Text = ResourceHelper.GetString("EstatePropertiesPage.labelName");
            this.labelName.Location = new Point(8, 22);
            this.labelName.Size = new Size(80, 20);
            this.textName.Name = "textName";
            this.textName.Location = new Point(92, 19);
            this.textName.Size = new Size(200, 21);
            this.groupBox.Name = "groupBox";
            this.groupBox.Dock = DockStyle.Top;
            this.groupBox.Size = new Size(300, 52);
            this.groupBox.Controls.Add(this.labelName);
            this.groupBox.Controls.Add(this.textName);
            this.Name = "EstatePropertiesPage";
            this.Size = new Size(300, 120);
            this.Controls.Add(this.groupBox);
            this.groupBox.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>Shows the estate's name, or writes the edited name back.</summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // A nested call made while the flag is set returns OtherValues without copying
            // anything.
            if (this.updatingDialogData)
                return UpdateDialogDataResult.OtherValues;
            EstateProperties estate = Data as EstateProperties;
            // A null Data or one of another type yields ProgrammingError before the flag is set,
            // so the flag stays false.
            if (estate == null)
                return UpdateDialogDataResult.ProgrammingError;
            this.updatingDialogData = true;
            UpdateDialogDataResult result;
            // False loads the name into the box and reports NoChanges. True writes the box text to
            // ObjectName and reports AllChanges, even when the text equals the old name.
            if (!updateDialogData)
            {
                this.textName.Text = estate.ObjectName;
                result = UpdateDialogDataResult.NoChanges;
            }
            else
            {
                estate.ObjectName = this.textName.Text;
                result = UpdateDialogDataResult.AllChanges;
            }
            this.updatingDialogData = false;
            return result;
        }
    }
}
