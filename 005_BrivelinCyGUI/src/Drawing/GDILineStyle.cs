/*
 * Holds one line style: a template string, a name, a PenStyle, a Pen and a DINLineBase element
 * that computes pattern lengths. DINLineStyleTable stores these entries, builds LinePen from
 * Template and finds entries by LinePenStyle. CreateLineElement maps a type name to one of seven
 * DINLineBase subclasses, and to a plain DINLineBase for any other non-empty name. A copy shares
 * the Pen but clones the line element.
 */
#region Using directives


using System;
using A;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

#endregion

namespace Brivelin.CyGUI.Drawing
{
        public class GDILineStyle : CyDialogData, ICloneable
        {
            /// <summary>
            /// Defaults to an empty template and name, a plain DINLineBase that computes nothing,
            /// and ISO128_02.
            /// </summary>
            public GDILineStyle()
                : base()
            {
                m_strTemplate = "";
                m_strName = "";
                m_LineElement = new DINLineBase();
                m_TypeLine = PenStyle.ISO128_02;
            }


            public GDILineStyle(GDILineStyle source)
                : base(source)
            {
                // Fills the new instance through the source's CopyValuesTo.
                source.CopyValuesTo(this);
            }


            #region ICloneable 成员

            override public object Clone()
            {
                return new GDILineStyle(this);
            }

            #endregion


            private static void CopyValues(GDILineStyle destination, GDILineStyle source)
            {
                destination.m_strTemplate = source.m_strTemplate;			// 线型
                destination.m_strName = source.m_strName;                  // 标准的英文名称	
                // Only the reference is copied, so both entries use one Pen, and disposing it
                // through either affects both.
                destination.m_penLine = source.m_penLine;
                // The virtual Clone keeps the element's subclass type; a null element stays null.
                destination.m_LineElement = source.m_LineElement == null ? null : (DINLineBase)(source.m_LineElement.Clone());
                destination.m_TypeLine = source.m_TypeLine;
            }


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

                // Only another GDILineStyle is accepted as destination.
                GDILineStyle spObj = destination as GDILineStyle;


                if (spObj == null)
                {
                    throw new BaseArgumentException(KQ.L(50046), KQ.L(41990));
                }

                CopyValues(spObj, this);
            }
            #endregion


            #region 元素属性

            // 线型模板
            public string Template
            {
                get { return m_strTemplate; }
                set { m_strTemplate = value;}
            }

            // 线型
            public string Name
            {
                get { return m_strName; }
                set { m_strName = value; }
            }

            /// <summary>
            /// Null until DINLineStyleTable.CreatePens sets it from a non-empty Template.
            /// </summary>
            public System.Drawing.Pen LinePen
            {
                get { return m_penLine; }
                set { m_penLine = value; }
            }


            /// <summary>
            /// May be null when it was created from an empty type name.
            /// </summary>
            public DINLineBase LineElement
            {
                get { return m_LineElement; }
                set { m_LineElement = value; }
            }


            public PenStyle LinePenStyle
            {
                get { return m_TypeLine; }
                set { m_TypeLine = value; }
            }

            #endregion

            /// <summary>
            /// The == comparison is an exact, case-sensitive string match.
            /// DINLineStyleTable.CreatePenStyle passes the same KQ.L ids, so each seeded entry gets
            /// its matching subclass.
            /// </summary>
            internal static DINLineBase CreateLineElement(string strNameOfType)
            {
                // Null or empty input gives a null element rather than a plain DINLineBase.
                if (string.IsNullOrEmpty(strNameOfType))
                    return null;
                if (strNameOfType == KQ.L(50123))
                {
                    return new DashDINLine();
                }
                if (strNameOfType == KQ.L(50142))
                {
                    return new DashDotDINLine();
                }
                if (strNameOfType == KQ.L(50161))
                {
                    return new DashDotDotDINLine();
                }
                if (strNameOfType == KQ.L(50180))
                {
                    return new DotDINLine();
                }
                if (strNameOfType == KQ.L(50199))
                {
                    return new DashDashDINLine();
                }
                if (strNameOfType == KQ.L(50218))
                {
                    return new DashTwoDashDINLine();
                }
                if (strNameOfType == KQ.L(50237))
                {
                    return new ZigZagDINLine();
                }

                // Any other name falls back to a plain DINLineBase, whose ComputeLine returns
                // false.
                return new DINLineBase();
            }

            /// <summary>
            /// Replaced and disposed by DINLineStyleTable.CreatePens.
            /// </summary>
            System.Drawing.Pen m_penLine;
            string m_strTemplate = string.Empty;					// 图线模板
            string m_strName = string.Empty;						// 图线名称
            PenStyle m_TypeLine = PenStyle.ISO128_02;					// 图线类型
            DINLineBase m_LineElement = new DINLineBase();				// 图线的元素
        }
    }
