/*
 * Keeps a list of GDILineStyle entries, each pairing a PenStyle with a line element and a Pen. The
 * default constructor seeds six entries, for ISO128_02, 04, 05, 07, 08 and 09. ReadFromXML appends
 * further entries from a configuration file beside the executable, and CreatePens then builds a
 * pen for each entry with a non-empty Template. Lookups by index or by PenStyle log any exception
 * and return null instead of throwing. Copies, clones and the serialization constructor take the
 * list as a whole.
 */
#region Using directives


using System;
using System.Collections.Generic;
using A;
using Brivelin.PrilaZo.Collections;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Base;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Infragistics.Win;
using System.IO;
using System.Xml;
using System.Globalization; 

#endregion

namespace Brivelin.CyGUI.Drawing
{
        /// <summary>
        /// 图线符号集
        /// </summary>   
        public class DINLineStyleTable : CyDialogData, ICloneable, ISerializable
        {
            public DINLineStyleTable()
                : base()
            {		
               
                // Only creates the entries; their LinePen stays null until CreatePens runs.
                CreatePenStyle();
            }

            public DINLineStyleTable(DINLineStyleTable src)
                : base(src)
            {               
                // The six default entries are not seeded here; the list starts empty from its
                // field initializer and its content comes from src.
                CopyValuesFrom(src);
            }


            #region ISerializable 成员

            protected DINLineStyleTable(SerializationInfo info, StreamingContext context)
                : base(info, context)
            {
                // If reading fails, the exception is logged and the list keeps its empty initial
                // value.
                try
                {
                    m_LstLineStyleDIN = info.GetValue(KQ.L(50485), typeof(BaseList<GDILineStyle>)) as BaseList<GDILineStyle>;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                }

            }

            #endregion


            /// <summary>
            /// 根据索引取图线画笔
            /// </summary>
            /// <param name="index"></param>
            /// <returns></returns>
            public Pen GetPen(int index)
            {
                try
                {
                    // Any exception from the indexer is logged and becomes a null result.
                    return m_LstLineStyleDIN[index].LinePen;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);

                    return null;
                }
            }
            public Pen GetPen(PenStyle pStyle)
            {
                try
                {
                    // The first entry with a matching PenStyle wins. Entries read from XML keep
                    // the ISO128_02 default set by the GDILineStyle constructor, so a lookup for
                    // ISO128_02 returns the seeded entry ahead of them.
                    foreach (GDILineStyle lineStyle in m_LstLineStyleDIN)
                    {
                        if (lineStyle.LinePenStyle.Equals(pStyle))
                            return lineStyle.LinePen;
                    }
                    return null;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);

                    return null;
                }
            }

            public GDILineStyle GetGDILineStyle(PenStyle pStyle)
            {
                try
                {
                    // Same first-match search as GetPen(PenStyle), but returns the whole entry.
                    foreach (GDILineStyle lineStyle in m_LstLineStyleDIN)
                    {
                        if (lineStyle.LinePenStyle.Equals(pStyle))
                            return lineStyle;
                    }
                    return null;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);

                    return null;
                }
            }

		/// <summary>
		/// Turns each entry's Template into a dash pattern by run lengths: every run of equal
		/// characters becomes one pattern entry equal to its length. For example, a template of
		/// three of one character, two of another, then one of the first gives {3, 2, 1}.
		/// </summary>
		public void CreatePens()
		{
			try
			{

				foreach (GDILineStyle style in m_LstLineStyleDIN)
				{							
					GDILineStyle lineStyle = style;				
					// GDI+ multiplies each dash pattern entry by the pen width, so with 0.25 a run
					// of 4 draws 1 unit.
					float penSize = 0.25f;

					Pen penLine = new Pen(System.Drawing.Color.Red, penSize);
					if (lineStyle.LinePenStyle == PenStyle.ISO128_02)
					{
						penLine.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom;
					}

					List<float> m_lstTemp = new List<float>();
					string strTemp = lineStyle.Template;
					// An empty Template leaves the entry's existing pen as it is and disposes the
					// new one.
					if (!string.IsNullOrEmpty(strTemp))
					{
						char _tempSymbol = strTemp[0];
						float n = 1;
						// A change of character closes the current run and starts a new one at 1.
						for (int i = 1; i < strTemp.Length; i++)
						{
							char _tempChar = strTemp[i];
							if (_tempChar.Equals(_tempSymbol))
							{
								n += 1;
							}
							else
							{
								m_lstTemp.Add(n);
								n = 1;
								_tempSymbol = strTemp[i];
							}
						}
						// The final run has no following change, so it is added after the loop.
						m_lstTemp.Add(n);
						float[] template = new float[m_lstTemp.Count];
						for (int i = 0; i < m_lstTemp.Count; i++)
						{
							template[i] = m_lstTemp[i];
						}
						penLine.DashPattern = template;
						// The old pen is disposed before it is replaced. GDILineStyle copies share
						// the same Pen object, so this also affects copies made from the entry.
						if (lineStyle.LinePen != null)
						{
							lineStyle.LinePen.Dispose();
						}
						lineStyle.LinePen = penLine;
					}
					else
					{
						penLine.Dispose();
					}
				}

			}
			catch (Exception ex)
			{
				// An exception stops the loop, and entries after the failing one keep their
				// previous pens.
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}

		}
            /// <summary>
            /// One scratch GDILineStyle is refilled for each style and a clone of it is stored, so
            /// the entries do not share objects; the clone also clones the LineElement. Template
            /// stays empty, so CreatePens gives these entries no pen unless a template is set
            /// later.
            /// </summary>
            private void CreatePenStyle()
            {
                try
                {
                    GDILineStyle lineStyle = new GDILineStyle();

                    lineStyle.LineElement = GDILineStyle.CreateLineElement(KQ.L(50123));
                    lineStyle.LinePenStyle = PenStyle.ISO128_02;
                    m_LstLineStyleDIN.Add(lineStyle.Clone() as GDILineStyle);

                    lineStyle.LineElement = GDILineStyle.CreateLineElement(KQ.L(50142));
                    lineStyle.LinePenStyle = PenStyle.ISO128_04;
                    m_LstLineStyleDIN.Add(lineStyle.Clone() as GDILineStyle);

                    lineStyle.LineElement = GDILineStyle.CreateLineElement(KQ.L(50161));
                    lineStyle.LinePenStyle = PenStyle.ISO128_05;
                    m_LstLineStyleDIN.Add(lineStyle.Clone() as GDILineStyle);

                    lineStyle.LineElement = GDILineStyle.CreateLineElement(KQ.L(50180));
                    lineStyle.LinePenStyle = PenStyle.ISO128_07;
                    m_LstLineStyleDIN.Add(lineStyle.Clone() as GDILineStyle);

                    lineStyle.LineElement = GDILineStyle.CreateLineElement(KQ.L(50199));
                    lineStyle.LinePenStyle = PenStyle.ISO128_08;
                    m_LstLineStyleDIN.Add(lineStyle.Clone() as GDILineStyle);

                    lineStyle.LineElement = GDILineStyle.CreateLineElement(KQ.L(50218));
                    lineStyle.LinePenStyle = PenStyle.ISO128_09;
                    m_LstLineStyleDIN.Add(lineStyle.Clone() as GDILineStyle);
                }
                catch (Exception ex)
                {
                    // A failure partway through leaves the entries added so far in the list.
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                }
            }

            /// <summary>
            /// 从XML类型的配置文件中读取数据
            /// </summary>
            public void ReadFromXML()
            {
                // The current culture is saved, replaced by a fixed culture for the read, and
                // restored in finally, including after the early return.
                CultureInfo culPrv = System.Threading.Thread.CurrentThread.CurrentCulture;
                try
                {
                    System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo(KQ.L(50264), false);

                    // The file name is the executable's directory joined with a fixed suffix.
                    string strFileName = Path.GetDirectoryName(Application.ExecutablePath);
                    strFileName += KQ.L(50275);
                    XmlDocument docAppNodes = new XmlDocument();
                    // With no resolver, external DTDs and entities referenced by the file are not
                    // fetched.
                    docAppNodes.XmlResolver = null;
                    docAppNodes.Load(strFileName);

                    XmlNode nodeConfiguration = docAppNodes.SelectSingleNode(KQ.L(50306));

                    if (nodeConfiguration == null)
                    {
                        return;
                    }

                    XmlNode nodeCyGUI = nodeConfiguration.SelectSingleNode(KQ.L(50315));

                    if (nodeCyGUI != null)
                    {
                        // New entries are appended after the existing ones; nothing is replaced or
                        // removed.
                        ReadLineStyleDINXML(nodeCyGUI);
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                }
                finally
                {
                    System.Threading.Thread.CurrentThread.CurrentCulture = culPrv;
                }
            }

            /// <summary>
            /// For each matched node, the type attribute gives Name, the template child's InnerXml
            /// gives Template, and the element child's InnerText picks the line element through
            /// CreateLineElement. LinePenStyle is not set, so it stays ISO128_02.
            /// </summary>
            private void ReadLineStyleDINXML(XmlNode node)
            {
                XmlNodeList lstNodeLine = node.SelectNodes(KQ.L(50346));
                if (lstNodeLine != null)
                {
                    foreach (XmlNode linenode in lstNodeLine)
                    {
                        XmlNode typeNode = linenode.Attributes.GetNamedItem(KQ.L(50365));
                        XmlNode templateNode = linenode.SelectSingleNode(KQ.L(50374));
                        XmlNode eleNode = linenode.SelectSingleNode(KQ.L(50391));
                        GDILineStyle lsDIN = new GDILineStyle();
                        // A node without the type attribute makes typeNode null and throws here;
                        // ReadFromXML catches the exception, and the entries added before that
                        // node stay in the list.
                        lsDIN.Name = typeNode.Value;
                        if (templateNode != null)
                        {
                            lsDIN.Template = templateNode.InnerXml;
                        }

                        if (eleNode != null)
                        {
                            // An unknown name yields a plain DINLineBase; an empty one yields
                            // null.
                            lsDIN.LineElement = GDILineStyle.CreateLineElement(eleNode.InnerText);
                        }
                        m_LstLineStyleDIN.Add(lsDIN);
                    }
                }

            }
            #region ICloneable 成员

            override public object Clone()
            {
                return new DINLineStyleTable(this);
            }

            #endregion


            private static void CopyValues(DINLineStyleTable destination, DINLineStyleTable source)
            {
                // The list copy is left entirely to BaseList.CopyValuesTo.
                source.m_LstLineStyleDIN.CopyValuesTo(destination.m_LstLineStyleDIN);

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

                DINLineStyleTable spObj = destination as DINLineStyleTable;


                // Only another DINLineStyleTable is accepted as destination.
                if (spObj == null)
                {
                    throw new BaseArgumentException(KQ.L(50398), KQ.L(41990));
                }

                CopyValues(spObj, this);
            }
            #endregion


            #region 元素属性
            public BaseList<GDILineStyle> LineStyleDIN
            {
                // Returns the live list, so changes made through it change this table.
                get{ return m_LstLineStyleDIN; }
            }
            #endregion

            // 图线符号的
            BaseList<GDILineStyle> m_LstLineStyleDIN = new BaseList<GDILineStyle>();
        }

}
