/*
 * Computes the ISO128_04 dash-dot line. ComputeLine fits n groups between n+1 dashes, each group
 * being a 3w gap, a 0.5w dot and a 3w gap. ComputeDINLinePattern returns that as a four-entry
 * repeating unit.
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
        /// 图线模板2，ISO128_04
        /// </summary>
        public class DashDotDINLine : DINLineBase, ICloneable
        {
            public DashDotDINLine()
                : base()
            {

            }

            public DashDotDINLine(DashDotDINLine source)
                : base(source)
            {
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                return new DashDotDINLine(this);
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
                    // 30.5w is allowed per dash and group, with 24w held back. Example w=1, length
                    // 200: round(176/30.5)=6.
                    iCountLineSegments = (int)System.Math.Round((fLengthLine - 24 * fWidthLine) / (30.5f * fWidthLine), 0);
                    // Each group takes 6.5w. Continuing the example: (200-39)/7=23, and seven
                    // dashes plus six groups fill 200.
                    fLengthOfLines = (fLengthLine - 6.5f * fWidthLine * iCountLineSegments) / (iCountLineSegments + 1);
                    fMinLength = 54.5f * fWidthLine; 
                    // Below 54.5w the dash is set to 54.5w, which is longer than the line itself.
                    // Example w=1, length 40: n=1 and the dash is 16.75, replaced by 54.5.
                    if (fLengthLine < fMinLength)
                    {
                        fLengthOfLines = fMinLength; 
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
                // The order is dash, 3w gap, 0.5w dot, 3w gap.
                return new float[] { (float)LengthOfLines, len2, len3, len2 };
            }
        }
}
