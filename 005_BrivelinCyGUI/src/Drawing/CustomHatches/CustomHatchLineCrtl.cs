/*
 * Binds one CustomHatchLine to its editor widgets in both directions. Assigning CHatchLine copies
 * the model into the widgets. After that, a change from the check box, either numeric editor or
 * the preview goes through CustomHatchLineCrtl_ValueChanged, which copies all widget values back
 * into the model and raises ValueChanged. The bUpdatingGUI flag is set for the whole copy, so
 * change events that the copy itself triggers cannot start a second copy in the middle of the
 * first.
 */
using System;
using System.Diagnostics;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
  public partial class CustomHatchLineCrtl : UserControl
  {
    bool bUpdatingGUI;
    CustomHatchLine customHatchLine;

    public CustomHatchLineCrtl()
    {
      InitializeComponent();
      ultraCheckEditorCreate.CheckedChanged += new EventHandler(CustomHatchLineCrtl_ValueChanged);
      linePropertiesPreview.PropertiesChanged += new PropertiesChangedEventHandler(linePropertiesPreview_PropertiesChanged);
      // Gives the preview a LineProperties object, so both copy directions in UpdateDialogData
      // have an object to read from and to write into.
      if (linePropertiesPreview.LineProperties == null) linePropertiesPreview.LineProperties = new LineProperties();
    }

    void linePropertiesPreview_PropertiesChanged(object sender, PropertiesPreviewEventArgs e)
    {
      CustomHatchLineCrtl_ValueChanged(sender, e);
    }

    void EnableStates()
    {
      try {
        if (customHatchLine == null) return;
        bool g = false;
        // The deviation editor is enabled only for the custom template line style, and every other
        // style disables it.
        if (customHatchLine.LineProps.LineStyle == LineStyle.CustomTemplate)
          g = true;
        else
          g = false;
        customHatchLine1.Enabled = g;
      }
      catch (Exception ex) {
        Logging.Log(this, ex.StackTrace, LoggingType.Warning);
      }
    }

    protected UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
    {
      if (bUpdatingGUI)
        return UpdateDialogDataResult.NoOperation;
      if (customHatchLine == null)
        return UpdateDialogDataResult.DataTypeInvalid;

      bUpdatingGUI = true;
      UpdateDialogDataResult result;
      // The editors pair up as follows: customHatchLineCrtl2 carries the distance and
      // customHatchLine1 carries the deviation.
      if (updateDialogData) {
        customHatchLine.LineProps.CopyValuesFrom(linePropertiesPreview.LineProperties);
        customHatchLine.DDistance = customHatchLineCrtl2.Value;
        customHatchLine.BCreate = ultraCheckEditorCreate.Checked;
        customHatchLine.DDeviation = customHatchLine1.Value;

        result = UpdateDialogDataResult.DataValidated;
      }
      else {
        linePropertiesPreview.LineProperties.CopyValuesFrom(customHatchLine.LineProps);
        ultraCheckEditorCreate.Checked = customHatchLine.BCreate;
        customHatchLineCrtl2.Value = customHatchLine.DDistance;
        customHatchLine1.Value = customHatchLine.DDeviation;

        result = UpdateDialogDataResult.DialogUpdated;
      }
      // Runs after either copy direction, so the deviation editor's enabled state follows the line
      // style that was just copied.
      EnableStates();
      bUpdatingGUI = false;
      return result;
    }

    private void CustomHatchLineCrtl_ValueChanged(object sender, EventArgs e)
    {
      // Only a result whose underlying enum value is zero stops ValueChanged from being raised.
      if (UpdateDialogData(true) == 0) return;
      FireValueChanged(e);
    }

    private void customHatchLine_ValueChanged(object sender, EventArgs e)
    {
      CustomHatchLineCrtl_ValueChanged(sender, e);
    }

    private void customHatchLine1_ValueChanged(object sender, EventArgs e)
    {
      CustomHatchLineCrtl_ValueChanged(sender, e);
    }

    #region Public Interface
    public CustomHatchLine CHatchLine
    {
      set
      {
        customHatchLine = value;
        // Assigning null stores the null, but the widgets keep showing the previous values.
        if (customHatchLine != null)
          UpdateDialogData(false);
      }
      get { return customHatchLine; }
    }
    public string LineName
    {
      get { return ultraCheckEditorCreate.Text; }
      set { ultraCheckEditorCreate.Text = value; }
    }

    public event EventHandler ValueChanged;
    #endregion
    protected virtual void FireValueChanged(EventArgs e)
    {
      try {
        // Exceptions thrown by subscribers are logged and are not passed back to the widget that
        // raised the change.
        if (ValueChanged != null)
          ValueChanged(this, e);
      }
      catch (Exception ex) {
        Logging.Log(this, ex.StackTrace, LoggingType.Warning);
      }

    }
  }
}
