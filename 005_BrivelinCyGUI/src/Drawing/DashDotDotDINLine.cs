/*
 * Computes the ISO128_05 dash with two dots. ComputeLine fits n groups between n+1 dashes, each
 * group being gap 3w, dot 0.5w, gap 3w, dot 0.5w, gap 3w. ComputeDINLinePattern returns the
 * six-entry repeating unit.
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
        /// 图线模板3, ISO128_05
        /// </summary>
        public class DashDotDotDINLine : DINLineBase, ICloneable
        {
            public DashDotDotDINLine()
                : base()
            {

            }

            public DashDotDotDINLine(DashDotDotDINLine source)
                : base(source)
            {
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                return new DashDotDotDINLine(this);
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
                    // 34w is allowed per dash and group, with 24w held back. Example w=1, length
                    // 200: round(176/34)=5.
                    iCountLineSegments = (int)System.Math.Round((fLengthLine - 24 * fWidthLine) / (34 * fWidthLine), 0);
                    // Each group takes 10w. Continuing the example: (200-50)/6=25, and six dashes
                    // plus five groups fill 200.
                    fLengthOfLines = (fLengthLine - 10 * fWidthLine * iCountLineSegments) / (iCountLineSegments + 1);
                    fMinLength = 58 * fWidthLine;
                    // Below 58w the dash is replaced. Lines shorter than 24w get a dash equal to
                    // their length and are drawn solid; from 24w up the dash becomes 58w. Example
                    // w=1: length 20 gives 20, length 40 gives 58.
                    if (fLengthLine < fMinLength)
                    {
                        if (fLengthLine < 24 * fWidthLine)
                        {
                            fLengthOfLines = fLengthLine; //线最短无限长度
                        }
                        else
                        {
                            fLengthOfLines = 58 * fWidthLine;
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
                    // Failure gives an empty array, not null.
                    return new float[0];
                }

                float len2 = width * 3;
                float len3 = width * 0.5f;
                // The order is dash, gap, dot, gap, dot, gap.
                return new float[] { (float)LengthOfLines, len2, len3, len2, len3, len2};

            }
        }

}
