/*
 * Dialog page that edits four layout sizes of a MaterialLegend3DProperties object bound as its
 * Data: header size, text size, and the widths of the material and lambda columns.
 * UpdateDialogData copies these values between the properties and the numeric editors, in the
 * direction set by its flag. While it runs, updatingDialogData is set, so a nested call returns at
 * once. InitializeComponent builds two group boxes with labels and editors, and Dispose releases
 * the components container.
 */
using Brivelin.CyGUI.Base;
using System;
namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.MaterialLegend
{
  public class MaterialLegend3DPage : CyUserDialogPage
  {
    /// <summary>
    /// With false, values are loaded from the properties into the editors and UPDATED is returned.
    /// With true, editor values are written back and WRITE_BACK is returned. If Data is not legend
    /// properties, PROBLEM_OCCURRED is returned.
    /// </summary>
    protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
    {
      try
      {
        // Stops a nested call while an update is running, such as one raised by the editor value
        // changes below.
        if (this.updatingDialogData)
        {
          return UpdateDialogDataResult.UP_TO_DATE;
        }
        MaterialLegend3DProperties props = this.Data as MaterialLegend3DProperties;
        if (props == null)
        {
          return UpdateDialogDataResult.PROBLEM_OCCURRED;
        }
        UpdateDialogDataResult result = UpdateDialogDataResult.UP_TO_DATE;
        this.updatingDialogData = true;
        if (!updateDialogData)
        {
          this.columnHeaderSizeEditor.Value = props.ColumnHeaderSize;
          this.textSizeEditor.Value = props.TextSize;
          this.materialColumnWidthEditor.Value = props.MaterialColumnWidth;
          this.lambdaColumnWidthEditor.Value = props.LambdaColWidth;
          result = UpdateDialogDataResult.UPDATED;
        }
        else
        {
          props.ColumnHeaderSize = this.columnHeaderSizeEditor.Value;
          props.TextSize = this.textSizeEditor.Value;
          props.MaterialColumnWidth = this.materialColumnWidthEditor.Value;
          props.LambdaColWidth = this.lambdaColumnWidthEditor.Value;
          result = UpdateDialogDataResult.WRITE_BACK;
        }
        // The flag is also cleared in the catch block if an exception is thrown above.
        this.updatingDialogData = false;
        return result;
      }
      catch (Exception e)
      {
        this.updatingDialogData = false;
        Brivelin.PrilaZo.Logging.Log(this, e.StackTrace, Brivelin.PrilaZo.LoggingType.ERROR);
        // Failures are logged and reported as a problem to the caller.
        return UpdateDialogDataResult.PROBLEM_OCCURRED;
      }
    }
    #region Disposal

    protected override void Dispose(bool disposing)
    {
      // If Disposing is true, the function was called from Dispose().
      // If disposing is false, the function was called from the finalizer.
      if (disposing)
      {
        if (this.components != null)
        {
          this.components.Dispose();
        }
      }
      base.Dispose(disposing);
    }
    #endregion Disposal


    #region Code in InitializeComponent
    /// <summary>
    /// All four editors hold doubles with three decimal places, a maximum of 500 and a starting
    /// value of 1, until UpdateDialogData loads the real values.
    /// </summary>
    private void InitializeComponent()
    {
      Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MaterialLegend3DPage));
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
      this.textSizeGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
      this.textSizeLabel = new Infragistics.Win.Misc.UltraLabel();
      this.textSizeEditor = new Brivelin.CyGUI.Controls.NumericEditor();
      this.columnHeaderSizeLabel = new Infragistics.Win.Misc.UltraLabel();
      this.columnHeaderSizeEditor = new Brivelin.CyGUI.Controls.NumericEditor();
      this.columnWidthGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
      this.lambdaColumnWidthLabel = new Infragistics.Win.Misc.UltraLabel();
      this.lambdaColumnWidthEditor = new Brivelin.CyGUI.Controls.NumericEditor();
      this.materialColumnWidthLabel = new Infragistics.Win.Misc.UltraLabel();
      this.materialColumnWidthEditor = new Brivelin.CyGUI.Controls.NumericEditor();
      ((System.ComponentModel.ISupportInitialize)(this.textSizeGroupBox)).BeginInit();
      this.textSizeGroupBox.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.textSizeEditor)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.columnHeaderSizeEditor)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.columnWidthGroupBox)).BeginInit();
      this.columnWidthGroupBox.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.lambdaColumnWidthEditor)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.materialColumnWidthEditor)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
      this.SuspendLayout();
      // 
      // textSizeGroupBox
      // 
      this.textSizeGroupBox.Controls.Add(this.textSizeLabel);
      this.textSizeGroupBox.Controls.Add(this.textSizeEditor);
      this.textSizeGroupBox.Controls.Add(this.columnHeaderSizeLabel);
      this.textSizeGroupBox.Controls.Add(this.columnHeaderSizeEditor);
      resources.ApplyResources(this.textSizeGroupBox, "ra");
      this.textSizeGroupBox.Name = "ra";
      // 
      // textSizeLabel
      // 
      resources.ApplyResources(appearance8, "appearance8");
      appearance8.ForceApplyResources = "";
      this.textSizeLabel.Appearance = appearance8;
      resources.ApplyResources(this.textSizeLabel, "rb");
      this.textSizeLabel.Name = "rb";
      // 
      // textSizeEditor
      // 
      this.textSizeEditor.BackColor = System.Drawing.Color.Transparent;
      this.textSizeEditor.DecimalPlaces = 3;
      this.textSizeEditor.LabelWidth = 50;
      resources.ApplyResources(this.textSizeEditor, "rc");
      this.textSizeEditor.MaxValue = 500D;
      this.textSizeEditor.Name = "rc";
      this.textSizeEditor.Value = 1D;
      this.textSizeEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.DOUBLE;
      // 
      // columnHeaderSizeLabel
      // 
      resources.ApplyResources(appearance1, "appearance1");
      appearance1.ForceApplyResources = "";
      this.columnHeaderSizeLabel.Appearance = appearance1;
      resources.ApplyResources(this.columnHeaderSizeLabel, "M");
      this.columnHeaderSizeLabel.Name = "M";
      // 
      // columnHeaderSizeEditor
      // 
      this.columnHeaderSizeEditor.BackColor = System.Drawing.Color.Transparent;
      this.columnHeaderSizeEditor.DecimalPlaces = 3;
      this.columnHeaderSizeEditor.LabelWidth = 50;
      resources.ApplyResources(this.columnHeaderSizeEditor, "rd");
      this.columnHeaderSizeEditor.MaxValue = 500D;
      this.columnHeaderSizeEditor.Name = "rd";
      this.columnHeaderSizeEditor.Value = 1D;
      this.columnHeaderSizeEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.DOUBLE;
      // 
      // columnWidthGroupBox
      // 
      this.columnWidthGroupBox.Controls.Add(this.materialColumnWidthLabel);
      this.columnWidthGroupBox.Controls.Add(this.materialColumnWidthEditor);
      this.columnWidthGroupBox.Controls.Add(this.lambdaColumnWidthLabel);
      this.columnWidthGroupBox.Controls.Add(this.lambdaColumnWidthEditor);
      resources.ApplyResources(this.columnWidthGroupBox, "re");
      this.columnWidthGroupBox.Name = "re";
      // 
      // lambdaColumnWidthLabel
      // 
      resources.ApplyResources(appearance6, "appearance6");
      resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
      appearance6.ForceApplyResources = global::A.CLL.L(31090);
      this.lambdaColumnWidthLabel.Appearance = appearance6;
      resources.ApplyResources(this.lambdaColumnWidthLabel, "T");
      this.lambdaColumnWidthLabel.Name = "T";
      // 
      // lambdaColumnWidthEditor
      // 
      this.lambdaColumnWidthEditor.BackColor = System.Drawing.Color.Transparent;
      this.lambdaColumnWidthEditor.DecimalPlaces = 3;
      this.lambdaColumnWidthEditor.LabelWidth = 50;
      resources.ApplyResources(this.lambdaColumnWidthEditor, "rg");
      this.lambdaColumnWidthEditor.MaxValue = 500D;
      this.lambdaColumnWidthEditor.Name = "rg";
      this.lambdaColumnWidthEditor.Value = 1D;
      this.lambdaColumnWidthEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.DOUBLE;
      // 
      // materialColumnWidthLabel
      // 
      appearance7.BackColor = System.Drawing.Color.Transparent;
      resources.ApplyResources(appearance7, "appearance7");
      resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
      appearance7.ForceApplyResources = global::A.CLL.L(48758);
      this.materialColumnWidthLabel.Appearance = appearance7;
      resources.ApplyResources(this.materialColumnWidthLabel, "P");
      this.materialColumnWidthLabel.Name = "P";
      // 
      // materialColumnWidthEditor
      // 
      this.materialColumnWidthEditor.BackColor = System.Drawing.Color.Transparent;
      this.materialColumnWidthEditor.DecimalPlaces = 3;
      this.materialColumnWidthEditor.LabelWidth = 50;
      resources.ApplyResources(this.materialColumnWidthEditor, "rf");
      this.materialColumnWidthEditor.MaxValue = 500D;
      this.materialColumnWidthEditor.Name = "rf";
      this.materialColumnWidthEditor.Value = 1D;
      this.materialColumnWidthEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.DOUBLE;
      // 
      // MaterialLegend3DPage
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.columnWidthGroupBox);
      this.Controls.Add(this.textSizeGroupBox);
      this.Name = "MaterialLegend3DPage";
      ((System.ComponentModel.ISupportInitialize)(this.textSizeGroupBox)).EndInit();
      this.textSizeGroupBox.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.textSizeEditor)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.columnHeaderSizeEditor)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.columnWidthGroupBox)).EndInit();
      this.columnWidthGroupBox.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.lambdaColumnWidthEditor)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.materialColumnWidthEditor)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
      this.ResumeLayout(false);

    }
    #endregion Code in InitializeComponent


    #region Code declarations
    /// <summary>
    /// Released in Dispose when disposing is true.
    /// </summary>
    private System.ComponentModel.IContainer components;
    private Infragistics.Win.Misc.UltraGroupBox textSizeGroupBox;
    private Infragistics.Win.Misc.UltraLabel textSizeLabel;
    private Brivelin.CyGUI.Controls.NumericEditor textSizeEditor;
    private Infragistics.Win.Misc.UltraLabel columnHeaderSizeLabel;
    private Brivelin.CyGUI.Controls.NumericEditor columnHeaderSizeEditor;
    private Infragistics.Win.Misc.UltraGroupBox columnWidthGroupBox;
    private Infragistics.Win.Misc.UltraLabel materialColumnWidthLabel;
    private Brivelin.CyGUI.Controls.NumericEditor materialColumnWidthEditor;
    private Infragistics.Win.Misc.UltraLabel lambdaColumnWidthLabel;
    private Brivelin.CyGUI.Controls.NumericEditor lambdaColumnWidthEditor;
    #endregion Code declarations
  }
}
