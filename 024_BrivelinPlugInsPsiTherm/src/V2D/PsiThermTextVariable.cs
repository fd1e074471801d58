/*
 * Supplies the PSI-Therm placeholders that text objects can contain, resolving each bracketed key
 * to a value of the current main PsiDetailElement. GetValue matches the variable's Key against the
 * constant keys. Position, description and remark fields come straight from the element's
 * PsiProps, while the PSI and fRsi values come from the calculation results when those exist. When
 * no main element is available, the base TextVariable decides the value.
 */
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Text;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements;




namespace Brivelin.PlugIns.PsiTherm.V2D
{
    /// <summary>
    /// Key strings that PsiThermTextVariable instances are created with; GetValue switches on
    /// exactly these values.
    /// </summary>
    public class PsiThermTextVariableKey
    {
        public const string POSITION = "[$PSI-Therm.Pos]";
        public const string PSIVALUE = "[$PSI-Therm.PSI]";
        public const string FRSIVALUE = "[$PSI-Therm.FRSI]";
        public const string DESCRIPT = "[$PSI-Therm.Bezeichnung]";
        public const string REMARK1 = "[$PSI-Therm.Bemerkung.1]";
        public const string REMARK2 = "[$PSI-Therm.Bemerkung.2]";
        public const string REMARK3 = "[$PSI-Therm.Bemerkung.3]";
        public const string REMARK4 = "[$PSI-Therm.Bemerkung.4]";
    }

    public class PsiThermTextVariable : TextVariable
    {
        public PsiThermTextVariable(string key, string name) : base(key,name)
        {
        }

        public override string GetValue(TextVariableArgs args)
        {
            var coreTextVarArgs = args as CoreTextVariableArgs;
            if (coreTextVarArgs != null)
            {
                Document doc = coreTextVarArgs.Document;

                if (doc != null)
                {
                    DocumentData data = doc.Data;
                }
            }

            // The element comes from the plug-in's global main control element, not from args, so
            // every variable resolves against the same element.
            PsiDetailElement detailElement = PsiTherm.GetMainControlElement();

            if (detailElement != null)
            {
                // A key not listed in the switch falls through to default and yields this empty
                // string rather than the base value.
                string retValue = string.Empty;

                switch (Key)
                {
                    case PsiThermTextVariableKey.POSITION:
                        retValue = detailElement.PsiProps.GenePosNum;
                        break;
                    case PsiThermTextVariableKey.PSIVALUE:
                        // Shows "---" until a PSI calculation result exists; string.Format without
                        // a provider uses the current culture, so under a German culture a numeric
                        // result of 0.05 appears as "0,05".
                        if (detailElement.ResultsPsiCalc != null)
                            retValue = string.Format("{0}", detailElement.ResultsPsiCalc.Value_Psi);
                        else
                            retValue = "---";
                        break;
                    case PsiThermTextVariableKey.FRSIVALUE:
                        if (detailElement.ResultsFValCalc != null)
                            retValue = string.Format("{0}", detailElement.ResultsFValCalc.Value_f_Rsi);
                        else
                            retValue = "---";
                        break;
                    case PsiThermTextVariableKey.DESCRIPT:
                        retValue = detailElement.PsiProps.GenePosName1;
                        break;
                    case PsiThermTextVariableKey.REMARK1:
                        // Property strings are returned unchanged, so a null remark gives a null
                        // result.
                        retValue = detailElement.PsiProps.RemarkText1;
                        break;
                    case PsiThermTextVariableKey.REMARK2:
                        retValue = detailElement.PsiProps.RemarkText2;
                        break;
                    case PsiThermTextVariableKey.REMARK3:
                        retValue = detailElement.PsiProps.RemarkText3;
                        break;
                    case PsiThermTextVariableKey.REMARK4:
                        retValue = detailElement.PsiProps.RemarkText4;
                        break;
                    default:
                        break;

                }
                return retValue;
            }

            return base.GetValue(args);
        }
    }
}
