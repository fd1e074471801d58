using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Wall {
  /// <summary>
  /// UserControl for choosing target walls for inner and/or outer walls
  /// </summary>
  public class TargetWallOptionsControl : UserControl {

    private CheckBox checkBoxAssignPartialOuter;
    private CheckBox checkBoxAssignInnerWalls;
    private CheckBox checkBoxAssignOuterWalls;
    private CheckBox checkBoxAssignCompleteInnerWalls;
    private GroupBox groupBox1;

    /// <summary>
    /// Initializes a new instance of the TargetWallOptionsControl class.
    /// </summary>
    public TargetWallOptionsControl() {
      InitializeComponent();
      // All four options start checked, so new walls attach wherever a choice exists until the
      // user clears one.
      this.checkBoxAssignInnerWalls.Checked = true;
      this.checkBoxAssignPartialOuter.Checked = true;
      this.checkBoxAssignOuterWalls.Checked = true;
      this.checkBoxAssignCompleteInnerWalls.Checked = true;
    }

    /// <summary>
    /// Flag for attaching a newly created wall to the inner wall if there is choice.
    /// </summary>
    public bool AssignInnerWalls {
      // Each flag reads the checkbox live, so callers see the current state rather than a copy
      // taken at construction.
      get { return this.checkBoxAssignInnerWalls.Checked; }
    }

    /// <summary>
    /// Flag for attaching a partial wall to the outer wall if there is choice.
    /// </summary>
    public bool AssignPartialOuter {
      get { return this.checkBoxAssignPartialOuter.Checked; }
    }

    /// <summary>
    /// Flag for attaching a newly created wall to an outer wall if there is choice.
    /// </summary>
    public bool AssignOuterWalls {
      get { return this.checkBoxAssignOuterWalls.Checked; }
    }

    /// <summary>
    /// Flag for attaching a newly created wall to a complete inner wall if there is choice.
    /// </summary>
    public bool AssignCompleteInnerWalls {
      get { return this.checkBoxAssignCompleteInnerWalls.Checked; }
    }

    private void InitializeComponent() {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(TargetWallOptionsControl));
      this.groupBox1 = new GroupBox();
      this.checkBoxAssignOuterWalls = new CheckBox();
      this.checkBoxAssignPartialOuter = new CheckBox();
      this.checkBoxAssignInnerWalls = new CheckBox();
      this.checkBoxAssignCompleteInnerWalls = new CheckBox();
      this.groupBox1.SuspendLayout();
      this.SuspendLayout();
      // 
      // groupBox1
      // 
      this.groupBox1.Controls.Add(this.checkBoxAssignCompleteInnerWalls);
      this.groupBox1.Controls.Add(this.checkBoxAssignOuterWalls);
      this.groupBox1.Controls.Add(this.checkBoxAssignPartialOuter);
      this.groupBox1.Controls.Add(this.checkBoxAssignInnerWalls);
      resources.ApplyResources(this.groupBox1, "groupBox1");
      this.groupBox1.Name = "groupBox1";
      this.groupBox1.TabStop = false;
      // 
      // checkBoxAssignOuterWalls
      // 
      resources.ApplyResources(this.checkBoxAssignOuterWalls, "checkBoxAssignOuterWalls");
      this.checkBoxAssignOuterWalls.Name = "checkBoxAssignOuterWalls";
      this.checkBoxAssignOuterWalls.UseVisualStyleBackColor = true;
      // 
      // checkBoxAssignPartialOuter
      // 
      resources.ApplyResources(this.checkBoxAssignPartialOuter, "checkBoxAssignPartialOuter");
      this.checkBoxAssignPartialOuter.Name = "checkBoxAssignPartialOuter";
      this.checkBoxAssignPartialOuter.UseVisualStyleBackColor = true;
      // 
      // checkBoxAssignInnerWalls
      // 
      resources.ApplyResources(this.checkBoxAssignInnerWalls, "checkBoxAssignInnerWalls");
      this.checkBoxAssignInnerWalls.Name = "checkBoxAssignInnerWalls";
      this.checkBoxAssignInnerWalls.UseVisualStyleBackColor = true;
      // 
      // checkBoxAssignCompleteInnerWalls
      // 
      resources.ApplyResources(this.checkBoxAssignCompleteInnerWalls, "checkBoxAssignCompleteInnerWalls");
      this.checkBoxAssignCompleteInnerWalls.Name = "checkBoxAssignCompleteInnerWalls";
      this.checkBoxAssignCompleteInnerWalls.UseVisualStyleBackColor = true;
      // 
      // TargetWallOptionsControl
      // 
      this.Controls.Add(this.groupBox1);
      this.Name = "TargetWallOptionsControl";
      resources.ApplyResources(this, "$this");
      this.groupBox1.ResumeLayout(false);
      this.groupBox1.PerformLayout();
      this.ResumeLayout(false);
    }
  }
}
