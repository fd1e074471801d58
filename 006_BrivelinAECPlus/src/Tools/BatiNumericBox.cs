/*
 * Numeric editor control that exposes the base ValueType through the eBatiNumericValueType enum,
 * translating in both directions: Nothing maps to Common, Angle to Angle, and Length to Length.
 */
using System;
using System.Windows.Forms;
using Brivelin.AECPlus;
namespace Brivelin.AECPlus.Tools
{
  /// <summary>
  /// Summary description for BatiNumericBox.
  /// </summary>
  public class BatiNumericBox : Brivelin.CyGUI.Controls.NumericEditor
  {
    public BatiNumericBox()
    {
      InitializeComponent();
    }

    #region Component Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
    }
    #endregion

    public eBatiNumericValueType BatiValueType{
      get
      {
        switch(base.ValueType)
        {
          case Brivelin.CyGUI.Controls.NumericValueType.Common:
            return eBatiNumericValueType.Nothing;
          case Brivelin.CyGUI.Controls.NumericValueType.Angle:
            return eBatiNumericValueType.Angle;
          case Brivelin.CyGUI.Controls.NumericValueType.Length:
            return eBatiNumericValueType.Length;
          // Any base type other than the three mapped ones reads back as Nothing, so reading this
          // property and then writing it back turns such a type into Common.
          default:
            return eBatiNumericValueType.Nothing;
        }
      }
      set
      {
        switch(value)
        {
          case eBatiNumericValueType.Nothing:
            base.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            break;
          case eBatiNumericValueType.Angle:
            base.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            break;
          case eBatiNumericValueType.Length:
            base.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            break;
          // Enum values outside the three mapped ones leave the base ValueType unchanged instead
          // of throwing.
          default:
            break;
        }
      }
    }
  }
}
