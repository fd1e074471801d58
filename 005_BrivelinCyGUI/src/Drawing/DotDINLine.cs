/*
 * Computes the ISO128_07 dotted line. ComputeLine fits n 3w gaps between n+1 short marks.
 * ComputeDINLinePattern returns {mark, gap}.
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
        /// 图线模板5, ISO128_07
        /// </summary>
        public class DotDINLine : DINLineBase, ICloneable
        {
            public DotDINLine()
                : base()
            {

            }

            public DotDINLine(DotDINLine source)
                : base(source)
            {
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                return new DotDINLine(this);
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
                    // 3.5w is allowed per mark and gap, with 0.5w held back for the last mark.
                    // Example w=1, length 36: round(35.5/3.5)=10.
                    iCountLineSegments = (int)System.Math.Round((fLengthLine - 0.5f * fWidthLine) / (3.5f * fWidthLine), 0);
                    // Continuing the example: (36-30)/11≈0.55, close to the 0.5w the count
                    // assumes.
                    fLengthOfLines = (fLengthLine - 3 * fWidthLine * iCountLineSegments) / (iCountLineSegments + 1);
                    fMinLength = 7.5f * fWidthLine; 
                    // Below 7.5w the mark takes the whole length, so the line is drawn solid.
                    // Example w=1, length 5: n=1 and the mark is 1, replaced by 5.
                    if (fLengthLine < fMinLength)
                    {
                        fLengthOfLines = fLengthLine; //线最短无限长度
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
                // The gap is fixed at 3w, as in ComputeLine.
                return new float[] { (float)LengthOfLines, len2};
            }
        }

}
