/*
 * Base for the line pattern elements. A subclass's ComputeLine stores the length and width, then
 * works out the segment count, dash length and minimum length into the protected fields. Its
 * ComputeDINLinePattern reads those fields back to build an array of lengths; in this base class
 * both methods compute nothing. Cloning and the copy constructor run through CopyValuesTo, which
 * checks the destination type and then copies all five fields.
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
        /// 线基础类
        /// </summary>
        public class DINLineBase:CyDialogData,ICloneable
        {
            public DINLineBase():base()
            {
            }

            public DINLineBase(DINLineBase source)
                : base(source)
            {
                // Dispatches on source's runtime type; every subclass override ends in
                // base.CopyValuesTo, so the five fields are copied either way.
                source.CopyValuesTo(this);
            }

            #region 属性
           #region 短线属性
            /// <summary>
            /// Holds 0 until a successful ComputeLine sets it.
            /// </summary>
            public float LengthOfLines
            {
                get { return fLengthOfLines; }
            }

            /// <summary>
            /// 小于此线长则不能用虚线方式表示
            /// </summary>
            public float MinLength
            {
                get { return fMinLength; }
            }
            #endregion

            #region 其他属性
            /// <summary>
            /// 点划线、双点划线有大于1的段数
            /// </summary>
            public int CountLineSegments
            {
                get { return iCountLineSegments;}
            }            
            #endregion
            #endregion

            #region ICloneable 成员

            /// <summary>
            /// Returns a plain DINLineBase; each subclass overrides Clone to keep its own type.
            /// </summary>
            override public object Clone()
            {
                return new DINLineBase(this);
            }

            #endregion


            /// <summary>
            /// Also copies the stored length and width, which have no public getters.
            /// </summary>
            private static void CopyValues(DINLineBase destination, DINLineBase source)
            {
                destination.iCountLineSegments = source.iCountLineSegments;
                destination.fLengthLine = source.fLengthLine;
                destination.fLengthOfLines = source.fLengthOfLines;
                destination.fMinLength = source.fMinLength;
                destination.fWidthLine = source.fWidthLine;
            }


            #region CopyValuesTo 成员

            override public void CopyValuesTo(CyDialogData destination)
            {
                if (destination == null)
                {

                    throw new BaseArgumentNullException(KQ.L(41990));
                }

                // Copying onto itself would change nothing, so it returns early.
                if (destination == this)
                {
                    return;
                }

                // Any DINLineBase subclass is accepted as destination; other CyDialogData types
                // throw BaseArgumentException.
                DINLineBase spObj = destination as DINLineBase;


                if (spObj == null)
                {
                    throw new BaseArgumentException(KQ.L(50496), KQ.L(41990));
                }
                CopyValues(spObj, this);
            }
            #endregion


            #region 公共方法
            /// <summary>
            /// 计算线的格式，各子类分别计算模板1-6的线格式
            /// </summary>
            /// <param name="length"></param>
            /// <param name="width"></param>
            /// <returns></returns>
            public virtual bool ComputeLine(float length, float width)
            {
                // False tells callers that nothing was computed, and the fields keep their
                // previous values.
                return false;
            }

            /// <summary>
            /// 计算全部图形位置,返回整个图线占有的空间数组，顺序是线长L1，空L2，点L3，空L4，点L5，空L6，循环该模式填充
            /// </summary>
            /// <param name="length"></param>
            /// <param name="width"></param>
            /// <returns></returns>
            public virtual float[] ComputeDINLinePattern(float length, float width)
            {
                // Returns null here, while subclasses return an empty array on failure, so callers
                // have to handle both.
                return null;
            }
            #endregion


            /// <summary>
            /// 段数
            /// </summary>
            protected int iCountLineSegments = 0;                  //段数
            /// <summary>
            /// Filled by ComputeLine and used as the first entry of the pattern array.
            /// </summary>
            protected float fLengthOfLines = 0;                      // 虚线的实线长度
            protected float fMinLength = 0;                      // 最短虚线的长度
            protected float fLengthLine = 0;                      // 虚线的长度
            protected float fWidthLine = 0;                       // 线宽
        }
}
