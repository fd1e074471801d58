using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;

namespace Brivelin.CyAEC.Model
{
    // The page's layout (no designer file in the sources): the name on top, below it the
    // building's storeys and rooms; a room checked in the tree belongs to the apartment.
    public partial class ApartmentPropertiesPage
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ultraGroupBoxName = new UltraGroupBox();
            this.lblName = new Label();
            this.txtName = new UltraTextEditor();
            this.ultraGroupBoxAptRooms = new UltraGroupBox();
            this.treeView = new UltraTree();
            this.ultraGroupBoxName.SuspendLayout();
            this.ultraGroupBoxAptRooms.SuspendLayout();
            this.SuspendLayout();

            this.lblName.Name = "lblName";
            this.lblName.Text = ResourceHelper.GetString("ApartmentPropertiesPage.lblName");
            this.lblName.Location = new Point(8, 22);
            this.lblName.Size = new Size(80, 20);
            this.txtName.Name = "txtName";
            this.txtName.Location = new Point(92, 19);
            this.txtName.Size = new Size(200, 21);
            this.ultraGroupBoxName.Name = "ultraGroupBoxName";
            this.ultraGroupBoxName.Dock = DockStyle.Top;
            this.ultraGroupBoxName.Size = new Size(300, 52);
            this.ultraGroupBoxName.Controls.Add(this.lblName);
            this.ultraGroupBoxName.Controls.Add(this.txtName);

            this.treeView.Name = "treeView";
            this.treeView.Dock = DockStyle.Fill;
            this.treeView.AfterCheck += new AfterNodeChangedEventHandler(this.treeView_AfterCheck);
            this.ultraGroupBoxAptRooms.Name = "ultraGroupBoxAptRooms";
            this.ultraGroupBoxAptRooms.Dock = DockStyle.Fill;
            this.ultraGroupBoxAptRooms.Controls.Add(this.treeView);

            this.Name = "ApartmentPropertiesPage";
            this.Size = new Size(300, 320);
            this.Controls.Add(this.ultraGroupBoxAptRooms);
            this.Controls.Add(this.ultraGroupBoxName);
            this.ultraGroupBoxName.ResumeLayout(false);
            this.ultraGroupBoxAptRooms.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
