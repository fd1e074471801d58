/*
 * Computes the ISO128_09 long dash with two short dashes. ComputeLine fits n groups between n+1
 * dashes, each group being gap 3w, short dash 6w, gap 3w, short dash 6w, gap 3w, which is 21w.
 * ComputeDINLinePattern returns the six-entry repeating unit.
 */
#region Using directives


using System;
using A;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

#endregion

namespace Brivelin.CyGUI.Drawing
{
        /// <summary>
        /// 图线模板6，ISO128_09
        /// </summary>
        public class DashTwoDashDINLine : DINLineBase, ICloneable
        {
            public DashTwoDashDINLine()
                : base()
            {

            }

            public DashTwoDashDINLine(DashTwoDashDINLine source)
                : base(source)
            {
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                return new DashTwoDashDINLine(this);
            }

            #endregion


            #region CopyValuesTo 成员

            override public void CopyValuesTo(CyDialogData destination)
            {
                if (destination == null)
                {

                    throw new BaseArgumentNullException(KQ.L(41990));
                }

                if (destination == this)
                {
                    return;
                }

                base.CopyValuesTo(destination);


            }
            #endregion

            public override bool ComputeLine(float length, float width)
            {
                try
                {                    
                    fLengthLine = length;
                    fWidthLine = width;                    
                    // Zero or negative width returns false before any division by width.
                    if (fWidthLine < 1e-10)
                    {
                        return false;
                    }
                    // 45w is allowed per dash and group, with 24w held back. Example w=1, length
                    // 300: round(276/45)=6.
                    iCountLineSegments = (int)System.Math.Round((fLengthLine - 24 * fWidthLine) / (45 * fWidthLine), 0);
                    // Continuing the example: (300-126)/7≈24.86, and seven dashes plus six groups
                    // fill 300.
                    fLengthOfLines = (fLengthLine - 21 * fWidthLine * iCountLineSegments) / (iCountLineSegments + 1);
                    fMinLength = 69 * fWidthLine;
                    // Below 69w the dash is replaced. Under 24w it equals the length, so the line
                    // is drawn solid; otherwise it becomes 69w. Example w=1: length 20 gives 20,
                    // length 50 gives 69.
                    if (fLengthLine < fMinLength)
                    {   if (fLengthLine < 24 * fWidthLine)
                        {
                            fLengthOfLines = fLengthLine; //线最短无限长度
                        }
                        else
                        {
                            fLengthOfLines = fMinLength;
                        }
                    }
                    return true;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);

                    return false;
                }

            }

            public override float[] ComputeDINLinePattern(float length, float width)
            {
                if (!ComputeLine(length, width))
                {
                    return new float[0];
                }

                float len2 = width * 3;
                float len3 = width * 6;
                // The order is dash, gap, short dash, gap, short dash, gap.
                return new float[] { (float)LengthOfLines, len2, len3, len2, len3, len2 };

            }
        }
}
