/*
 * Gives NumericEditor design-time support in Windows Forms by adding a baseline snap line to the
 * designer's alignment guides.
 */
using System.Collections;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;

namespace Brivelin.CyGUI.Controls.Design
{
  /// <summary>
  /// Designer für den UltraNumericEditor.
  /// </summary>
  public class NumericEditorDesigner : ControlDesigner
  {
    /// <summary>
    /// Constructor
    /// </summary>
    public NumericEditorDesigner()
    {
    }

    /// <summary>
    /// Filter unnötiger Properties
    /// </summary>
    /// <param name="properties"></param>
    protected override void PreFilterProperties(IDictionary properties)
    {
      base.PreFilterProperties(properties);
    }
    
    public override IList SnapLines
    {
      get
      {
        // When the designed control is not a NumericEditor, the cast yields null and only the base
        // designer's snap lines are returned.
        NumericEditor numberEditor = Control as NumericEditor;
        IList snapLines = base.SnapLines;
        if (numberEditor != null)
        {
          // The baseline offset is taken from the control's BaseLine property each time the
          // designer reads SnapLines.
          snapLines.Add(new SnapLine(SnapLineType.Baseline, numberEditor.BaseLine));
        }
        return snapLines;
      }
    }
  }
}
