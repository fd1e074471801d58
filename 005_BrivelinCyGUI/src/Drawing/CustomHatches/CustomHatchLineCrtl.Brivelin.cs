/*
 * Designer half of the hatch line editor: creates a check box, a line preview and two numeric
 * editors typed for hatch distance, applies their resources, and hooks each editor's ValueChanged;
 * Dispose releases the components container.
 */
namespace Brivelin.CyGUI.Drawing.CustomHatches
{
  partial class CustomHatchLineCrtl
  {
    private System.ComponentModel.IContainer components = null;

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Component Designer generated code

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomHatchLineCrtl));
      this.ultraCheckEditorCreate = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
      this.customHatchLine1 = new Brivelin.CyGUI.Controls.NumericEditor();
      this.linePropertiesPreview = new LinePropertiesPreview();
      this.customHatchLineCrtl2 = new Brivelin.CyGUI.Controls.NumericEditor();
      ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditorCreate)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.customHatchLine1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.customHatchLineCrtl2)).BeginInit();
      this.SuspendLayout();
      // 
      // ultraCheckEditorCreate
      // 
      resources.ApplyResources(this.ultraCheckEditorCreate, "ultraCheckEditorCreate");
      this.ultraCheckEditorCreate.Name = "ultraCheckEditorCreate";
      // 
      // customHatchLine1
      // 
      this.customHatchLine1.BackColor = System.Drawing.Color.Transparent;
      this.customHatchLine1.LabelWidth = 40;
      resources.ApplyResources(this.customHatchLine1, "customHatchLine1");
      this.customHatchLine1.Name = "customHatchLine1";
      this.customHatchLine1.Value = 1D;
      this.customHatchLine1.ValueType = Brivelin.CyGUI.Controls.NumericValueType.CustomHatchDistance;
      this.customHatchLine1.ValueChanged += new System.EventHandler(this.customHatchLine1_ValueChanged);
      // 
      // linePropertiesPreview
      // 
      this.linePropertiesPreview.Cursor = System.Windows.Forms.Cursors.Hand;
      this.linePropertiesPreview.EnableFreeSamples = false;
      resources.ApplyResources(this.linePropertiesPreview, "linePropertiesPreview");
      this.linePropertiesPreview.Name = "linePropertiesPreview";
      // 
      // customHatchLineCrtl2
      // 
      this.customHatchLineCrtl2.BackColor = System.Drawing.Color.Transparent;
      this.customHatchLineCrtl2.LabelWidth = 40;
      resources.ApplyResources(this.customHatchLineCrtl2, "customHatchLineCrtl2");
      this.customHatchLineCrtl2.Name = "customHatchLineCrtl2";
      this.customHatchLineCrtl2.Value = 1D;
      this.customHatchLineCrtl2.ValueType = Brivelin.CyGUI.Controls.NumericValueType.CustomHatchDistance;
      this.customHatchLineCrtl2.ValueChanged += new System.EventHandler(this.customHatchLine_ValueChanged);
      // 
      // CustomHatchLineCrtl
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.customHatchLine1);
      this.Controls.Add(this.linePropertiesPreview);
      this.Controls.Add(this.customHatchLineCrtl2);
      this.Controls.Add(this.ultraCheckEditorCreate);
      this.Name = "CustomHatchLineCrtl";
      ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditorCreate)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.customHatchLine1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.customHatchLineCrtl2)).EndInit();
      this.ResumeLayout(false);
    }

    #endregion

    private Infragistics.Win.UltraWinEditors.UltraCheckEditor ultraCheckEditorCreate;
    private Brivelin.CyGUI.Controls.NumericEditor customHatchLineCrtl2;
    private LinePropertiesPreview linePropertiesPreview;
    private Brivelin.CyGUI.Controls.NumericEditor customHatchLine1;
  }
}
