/*
 * Line element returned by CreateLineElement for the name KQ.L(50237). ComputeLine returns false
 * without storing the length or width. As a result ComputeDINLinePattern returns an empty array
 * for every input, and the base fields keep their zero or copied values. Cloning and copying work
 * as in the other DINLineBase subclasses.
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
        /// 图线模板7，ISO128_Zigzag
        /// </summary>
        public class ZigZagDINLine : DINLineBase, ICloneable
        {
            public ZigZagDINLine()
                : base()
            {

            }

            public ZigZagDINLine(ZigZagDINLine source)
                : base(source)
            {
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                // Keeps the ZigZagDINLine type, so copies of a GDILineStyle holding this element
                // keep it as well.
                return new ZigZagDINLine(this);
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

                // The base performs the type check and copies the five fields.
                base.CopyValuesTo(destination);


            }
            #endregion

            public override bool ComputeLine(float length, float width)
            {
                try
                {                    
                    // The inputs are ignored; false is returned for every length and width.
                    return false;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);

                    return false;
                }

            }

            public override float[] ComputeDINLinePattern(float length, float width)
            {
                // Because ComputeLine returns false, this branch is taken on every call.
                if (!ComputeLine(length, width))
                {
                    return new float[0];
                }

                float len2 = width * 3;
                return new float[] { (float)LengthOfLines, len2 };
            }
        }

}
