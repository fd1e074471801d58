/*
 * Computes the ISO128_02 dashed line. ComputeLine fits a whole number of dashes, with 3w gaps
 * between them, into the given length. ComputeDINLinePattern returns the repeating pair {dash,
 * gap}. Copying adds only null and self checks before deferring to DINLineBase.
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
        /// 图线模板1, ISO128_02
        /// </summary>
        public class DashDINLine : DINLineBase, ICloneable
        {
            public DashDINLine()
                : base()
            {

            }

            public DashDINLine(DashDINLine source)
                : base(source)
            {
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                return new DashDINLine(this);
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


            /// <summary>
            /// 根据线的长度和宽度，计算线的分段数，空隙间距和最短长度。计算小于最短长度的线将不能正确表示
            /// </summary>
            /// <param name="length"></param>
            /// <param name="width"></param>
            /// <returns></returns>
            public override bool ComputeLine(float length, float width)
            {
                try
                {
                    fLengthLine = length;
                    fWidthLine = width;

                    // A width at or near zero would divide by zero below, so it returns false; the
                    // length and width are still stored.
                    if (fWidthLine < 1e-10)
                    {
                        return false;
                    }
                    // n is the number of 3w gaps between n+1 dashes; 15w is allowed per dash and
                    // gap, with 12w held back. Example w=1, length 100: round(88/15)=6.
                    iCountLineSegments = (int)System.Math.Round((fLengthLine - 12 * fWidthLine) / (15 * fWidthLine), 0);
                    // The dashes share what the gaps leave. Continuing the example:
                    // (100-18)/7=11.71, and seven dashes plus six gaps fill exactly 100.
                    fLengthOfLines = (fLengthLine - 3 * fWidthLine * iCountLineSegments) / (iCountLineSegments + 1);
                    fMinLength = 27 * fWidthLine;
                    // Below 27w the dash is fixed at 12w. Example w=1, length 20: n=1 and the dash
                    // is 8.5, replaced by 12. For lines under 4.5w, n becomes -1 and the float
                    // division by zero gives infinity, which this branch overwrites.
                    if (fLengthLine < fMinLength)
                    {
                        fLengthOfLines =12 * fWidthLine; 
                    }

                    return true;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);

                    return false;
                }

            }

            /// <summary>
            /// 计算全部图形位置,
            /// 返回整个图线占有的空间数组，顺序是线长L1，空L2
            /// </summary>
            /// <param name="length"></param>
            /// <param name="width"></param>
            /// <returns></returns>
            public override float[] ComputeDINLinePattern(float length, float width)
            {
                if (!ComputeLine(length, width))
                {
                    // Failure gives an empty array, not null.
                    return new float[0];
                }

                // The gap is always 3w, matching the 3w per gap used in ComputeLine.
                float len2 = width * 3;
                return new float[] { (float)LengthOfLines, len2 };
            }
        }
    }
