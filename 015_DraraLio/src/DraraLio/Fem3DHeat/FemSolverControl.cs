/*
 * A fixed tool-window form with no icon and no child controls, sized 382×93, whose Name and Text
 * are set in InitializeComponent.
 */
namespace DraraLio.Fem3DHeat
{
  public class FemSolverControl : System.Windows.Forms.Form
  {
    private System.ComponentModel.IContainer components = null;
    public FemSolverControl()
      : base()
    {
      InitializeComponent();
    }


    /// <summary>
    /// Disposes the designer container only when disposing is true, then defers to the base form.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    private void InitializeComponent()
    {
      this.SuspendLayout();

      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(382, 93);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
      this.Name = A.GI.L(8713);
      this.ShowIcon = false;
      this.Text = A.GI.L(8746);
      this.ResumeLayout(false);
    }

    #endregion

    


  }
}
