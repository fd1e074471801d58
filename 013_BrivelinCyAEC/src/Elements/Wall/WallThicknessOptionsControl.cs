/*
 * A panel offering a fixed drop-down list of three wall thickness entries whose texts come from
 * resources; it preselects the second entry and exposes only the chosen index, not the text.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;

using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Wall {
  /// <summary>
  /// UserControl for setting the thickness of a wall
  /// </summary>
  public class WallThicknessOptionsControl : UserControl {

    private ComboBox comboBoxThicknesses;
    private GroupBox groupBox1;

    /// <summary>
    /// Initializes a new instance of the WallThicknessOptionsControl class.
    /// </summary>
    public WallThicknessOptionsControl() {
      InitializeComponent();
      // This must follow InitializeComponent, which creates the combo box and adds its three
      // items; index 1 is the second item.
      this.comboBoxThicknesses.SelectedIndex = 1;
    }

    private void InitializeComponent() {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(WallThicknessOptionsControl));
      this.groupBox1 = new GroupBox();
      this.comboBoxThicknesses = new ComboBox();
      this.groupBox1.SuspendLayout();
      this.SuspendLayout();
      // 
      // groupBox1
      // 
      this.groupBox1.Controls.Add(this.comboBoxThicknesses);
      resources.ApplyResources(this.groupBox1, "groupBox1");
      this.groupBox1.Name = "groupBox1";
      this.groupBox1.TabStop = false;
      // 
      // comboBoxThicknesses
      // 
      this.comboBoxThicknesses.DropDownStyle = ComboBoxStyle.DropDownList;
      this.comboBoxThicknesses.FormattingEnabled = true;
      this.comboBoxThicknesses.Items.AddRange(new object[] {
        resources.GetString("comboBoxThicknesses.Items"),
        resources.GetString("comboBoxThicknesses.Items1"),
        resources.GetString("comboBoxThicknesses.Items2")});
      resources.ApplyResources(this.comboBoxThicknesses, "comboBoxThicknesses");
      this.comboBoxThicknesses.Name = "comboBoxThicknesses";
      // 
      // WallThicknessOptionsControl
      // 
      this.Controls.Add(this.groupBox1);
      this.Name = "WallThicknessOptionsControl";
      resources.ApplyResources(this, "$this");
      this.groupBox1.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    /// <summary>
    /// The index of the selected wall thickness.
    /// </summary>
    public int SelectedIndex {
      // With DropDownList style the user can only pick a listed item, so the value is one of 0 to
      // 2, or -1 if the selection is cleared.
      get { return this.comboBoxThicknesses.SelectedIndex; }
    }
  }
}
