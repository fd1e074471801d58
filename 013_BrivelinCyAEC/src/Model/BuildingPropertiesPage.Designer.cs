using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyAEC.Model
{
    // The page's layout (no designer file in the sources): the building's name.
    public partial class BuildingPropertiesPage
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.groupBox = new UltraGroupBox();
            this.labelName = new Label();
            this.textName = new UltraTextEditor();
            this.groupBox.SuspendLayout();
            this.SuspendLayout();

            this.labelName.Name = "labelName";
            this.labelName.Text = ResourceHelper.GetString("BuildingPropertiesPage.labelName");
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

            this.Name = "BuildingPropertiesPage";
            this.Size = new Size(300, 120);
            this.Controls.Add(this.groupBox);
            this.groupBox.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
