/*
 * Supplies text for layout variables from the PSI detail element that is currently active.
 * GetValue compares the variable's key with localized strings and returns a detail property or a
 * formatted calculation result. It falls back to the base TextVariable when there is no active
 * element or it has no detail properties.
 */
using Brivelin.CyGUI.Drawing;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;

namespace Brivelin.PlugIns.PsiTherm3D.V2D
{
  public class PsiTherm3DTextVariable : TextVariable
  {
    public PsiTherm3DTextVariable(string key, string name)
      : base(key, name)
    {
    }
    public override string GetValue(TextVariableArgs args)
    {
      PsiDetail3DElement rahmen = PsiTherm3D.GetActivePsiDetail3DElement();
      if (rahmen != null)
      {
        if (rahmen.DetailProps != null)
        {
          // A key that matches none of the cases yields an empty string, not the base value.
          string ret = string.Empty;
          string key = this.Key;

          if (key == A.CLL.L(4))
          {
            ret = rahmen.DetailProps.GenePosNum;
          }
          else if (key == A.CLL.L(166))
          {
            // Results share one format string; without a calculation a fixed localized text is
            // returned instead.
            if (rahmen.ResultsPsiCalc != null)
            {
              ret = string.Format(A.CLL.L(19008), rahmen.ResultsPsiCalc.ChiValue);
            }
            else
            {
              ret = A.CLL.L(19021);
            }
          }
          else if (key == A.CLL.L(236))
          {
            if (rahmen.ResultsFValCalc != null)
            {
              ret = string.Format(A.CLL.L(19008), rahmen.ResultsFValCalc.Value_f_Rsi);
            }
            else
            {
              ret = A.CLL.L(19021);
            }
          }
          else if (key == A.CLL.L(78))
          {
            ret = rahmen.DetailProps.GenePosName1;
          }
          else if (key == A.CLL.L(310))
          {
            ret = rahmen.DetailProps.RemarkText1;
          }
          else if (key == A.CLL.L(398))
          {
            ret = rahmen.DetailProps.RemarkText2;
          }
          else if (key == A.CLL.L(486))
          {
            ret = rahmen.DetailProps.RemarkText3;
          }
          else if (key == A.CLL.L(574))
          {
            ret = rahmen.DetailProps.RemarkText4;
          }
          return ret;
        }
      }
      return base.GetValue(args);
    }
  }
}
