/*
 * Computes the ISO128_08 line: long dashes separated by a 3w gap, a 6w short dash and another 3w
 * gap. ComputeLine stores the dash count and length in the base fields. ComputeDINLinePattern
 * turns them into a four-entry repeating unit. Copying adds null and self checks before deferring
 * to DINLineBase.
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
        /// 图线模板1, ISO128_08
        /// </summary>
        public class DashDashDINLine : DINLineBase, ICloneable
        {
            public DashDashDINLine()
                : base()
            {

            }

            public DashDashDINLine(DashDashDINLine source)
                : base(source)
            {
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                return new DashDashDINLine(this);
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
            /// 计算图线格式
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
                    
                    // Zero or negative width returns false before any division by width.
                    if (fWidthLine < 1e-10)
                    {
                        return false;
                    }
                    // One repeat is a dash plus 12w of gaps and short dash. 24w is held back for
                    // the end dash. Example: w=1, length 180 gives round(156/36)=4 repeats.
                    iCountLineSegments = (int)System.Math.Round((fLengthLine - 24 * fWidthLine) / (36 * fWidthLine), 0);
                    // There are n+1 dashes around n repeats. Continuing the example: (180 - 48) /
                    // 5 = 26.4.
                    fLengthOfLines = (fLengthLine - 12 * fWidthLine * iCountLineSegments) / (iCountLineSegments + 1);
                    // Lines shorter than 60w cannot hold the pattern, so the dash takes the full
                    // length. Example w=1, length 50: n=round(26/36)=1 and the dash is
                    // (50-12)/2=19, replaced by 50. The first dash then covers the whole line.
                    fMinLength = 60 * fWidthLine;
                    if (fLengthLine < fMinLength)
                    {
                        fLengthOfLines = fLengthLine; //线最短无限长度
                    }
                    // True is returned in the short-line case too.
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
            /// 返回整个图线占有的空间数组，顺序是线长L1，空L2，点L3，空L4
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

                float len2 = width * 3;
                float len3 = width * 6;
                // The order is dash, gap, short dash, gap. With w=1 and length 180 this gives
                // {26.4, 3, 6, 3}, and five dashes with four 12w groups fill 180.
                return new float[] { (float)LengthOfLines, len2, len3, len2, };

            }
        }
    }
