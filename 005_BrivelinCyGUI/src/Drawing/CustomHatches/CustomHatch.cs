/*
 * Holds a named hatch made of several CustomHatchDesign entries, identified by a Guid, and renders
 * it into a bitmap. The design list, id and name travel through three routes. Copying goes through
 * Clone, CloneUndo and the copy constructor, which all end in CopyValuesTo. Binary serialization
 * uses GetObjectData and the protected constructor with matching keys. Configuration uses
 * WriteDefaults and ReadDefaults, which store each design in its own numbered sub-category.
 * Drawing runs from DrawCustomHatch to CreateCustomHatch for each design, then to DrawLine for
 * each hatch line, with all lines sharing one y position that DrawLine advances by reference.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    /// <summary>
    /// CustomHatch: stores alle Values of a CustomHatch (Syntax, Adress of CustomHatchDesigns etc)
    /// </summary>
    [Serializable()]
    [NineRays.Obfuscator.NotObfuscate]
    public class CustomHatch : ICloneable, ISerializable
    {
        /// <summary>
        /// The HatchID property is read-only; only the constructors, Clone, CopyValuesTo and
        /// ReadDefaults assign this field.
        /// </summary>
        private Guid hatchID = Guid.Empty;
        /// <summary>
        /// Each instance gets its own list, so the copy constructor has a list to copy into; the
        /// setter and the serialization constructor can replace it, including with null.
        /// </summary>
        private BaseList<CustomHatchDesign> cHatchDesignList = new BaseList<CustomHatchDesign>(5);
        private string name = string.Empty;

        #region Constructors

        /// <summary>
        /// Custom HAtch Constructor
        /// </summary>
        public CustomHatch()
        {
            // A new hatch gets a resource name, a fresh id and five empty designs; ReadDefaults
            // later clears this list and may leave fewer designs or none.
            name = ResourceHelper.GetString(A.KQ.L(10100));
            hatchID = Guid.NewGuid();

            for (int i = 0; i < 5; i++)
            {
                this.CHatchDesignList.Add(new CustomHatchDesign());
            }
        }

        /// <summary>
        /// Keeps the source's hatchID, so the copy and the source carry the same id; a null source
        /// throws, because CopyValuesFrom calls through it outside any try block.
        /// </summary>
        public CustomHatch(CustomHatch source)
        {
            CopyValuesFrom(source);
        }

        /// <summary>
        /// Reads back the three entries under the keys GetObjectData writes, and GetValue throws if
        /// a key is absent. A stored design list of another type becomes null through the as cast.
        /// </summary>
        protected CustomHatch(SerializationInfo info, StreamingContext context)
        {
            cHatchDesignList = info.GetValue(A.KQ.L(52918), typeof(BaseList<CustomHatchDesign>)) as BaseList<CustomHatchDesign>;
            hatchID = (Guid)info.GetValue(A.KQ.L(52943), typeof(Guid));
            name = info.GetString(A.KQ.L(37713));
        }

        #endregion

        #region ICloneable

        /// <summary>
        /// Gives the copy a new id, so it is a separate hatch; CloneUndo below keeps the source's
        /// HatchID instead.
        /// </summary>
        public object Clone()
		{
			CustomHatch result = new CustomHatch(this);
            result.hatchID = Guid.NewGuid();
			return result;
		}

		public object CloneUndo()
		{
			CustomHatch result = new CustomHatch(this);
			return result;
		}

		/// <summary>
		/// Exceptions are logged and swallowed, so des may be left partly updated, for example with
		/// the new id but the old name if the list copy fails. The designs are copied into des's
		/// existing list rather than replacing its reference.
		/// </summary>
		public void CopyValuesTo(CustomHatch des)
		{
			try 
			{
                des.hatchID = this.hatchID;
				des.CHatchDesignList.CopyValuesFrom(this.CHatchDesignList);
				des.name = this.name;			
			}
			catch (Exception ex) 
			{
				Brivelin.PrilaZo.Logging.Log( this, ex.StackTrace ,CyUtil.LoggingType.Error);
			}
		}

		/// <summary>
		/// Delegates to the source, so a null source throws NullReferenceException here instead of
		/// being logged.
		/// </summary>
		public void CopyValuesFrom(CustomHatch source)
		{
			source.CopyValuesTo(this);
		}

		#endregion Cloneable

		#region ISerializable Members

		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue(A.KQ.L(52918), this.CHatchDesignList);
            info.AddValue(A.KQ.L(52943), this.hatchID);
			info.AddValue(A.KQ.L(37713), this.name);
		}

		#endregion ISerializable Members

        #region Public Properties

        public string Name
        {
            get { return this.name; }
            set { this.name = value; }
        }

        public Guid HatchID
        {
            get { return hatchID; }
        }

        /// <summary>
        /// May be set to null; WriteDefaults and ReadDefaults then leave the designs out.
        /// </summary>
        public BaseList<CustomHatchDesign> CHatchDesignList
        {
            get { return cHatchDesignList; }
            set { cHatchDesignList = value; }
        }

        #endregion

        #region Serialization of Configuration

        /// <summary>
        /// WriteDefaults - writes all values of the current object to the ConfigCategory supplied
        /// in eventArgs (optionally a sub category is created according the PrefixIndex values)
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns>true when all settings were successfully written, otherwise false</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory config = eventArgs.ConfigCategory;
                // For an embedded category, values go into a sub-category chosen by PrefixIndex; a
                // null category returns false before anything is written.
                if (GlobalConfig.IsEmbeddedCategory(config, this))
                {
                    //look for sub category in paramater list with familiar prefix index
                    config = GlobalConfig.CreateSubCategory(config, this, eventArgs.PrefixIndex);
                }

                if (config == null)
                {
                    return false;
                }

                CyConfigOption configOption;

                configOption = config.Options[A.KQ.L(37713), true];
                if (configOption != null)
                {
                    configOption.Value = name;
                }

                configOption = config.Options[A.KQ.L(52943), true];
                if (configOption != null)
                {
                    configOption.Value = hatchID;
                }

                // Designs are numbered from 1 in list order, the first under the key ending in "1"
                // and the second under "2". ReadDefaults stops at the first missing number, so
                // this numbering must have no gaps.
                if (this.cHatchDesignList != null)
                {
                    int i = 1;
                    foreach (CustomHatchDesign item in this.cHatchDesignList)
                    {
                        CyDialogDefaultsEventArgs args = new CyDialogDefaultsEventArgs();
                        args.ConfigCategory = config.Categories[A.KQ.L(52958) + i.ToString(), true];
                        if (args.ConfigCategory != null)
                        {
                            bool persistSuccess = item.WriteDefaults(args);
                        }

                        i++;
                    }
                }

                // Returns the result of persisting the configuration; an exception anywhere above
                // is logged and returns false.
                return config.Configuration.PersistChanges();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// ReadDefaults - reads all config settings from the supplied eventArgs (the ConfigCategory is
        /// passed by the event subscriber to the conf eventArgs) and sets all properties accordingly
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory config = eventArgs.ConfigCategory;
                if (GlobalConfig.IsEmbeddedCategory(config, this))
                {
                    //look for sub category in parameter list with familiar prefix index
                    config = GlobalConfig.CreateSubCategory(config, this, eventArgs.PrefixIndex);
                }

                if (config == null)
                {
                    return false;
                }

                CyConfigOption configOption;

                // A missing name option leaves an empty name, and a missing id creates a new Guid.
                // A stored id that is not a Guid makes the cast throw, which is logged and returns
                // false after the name was already replaced.
                configOption = config.Options[A.KQ.L(37713)];
                if (configOption != null && configOption.Value != null)
                {
                    this.name = configOption.Value as string;
                }
                else
                {
                    this.name = string.Empty;
                }

                configOption = config.Options[A.KQ.L(52943)];
                if (configOption != null && configOption.Value != null)
                {
                    this.hatchID = (Guid)configOption.Value;
                }
                else
                {
                    this.hatchID = Guid.NewGuid();
                }

                // Replaces the designs with those found in numbered sub-categories 1, 2 and so on,
                // up to the first missing number. For example, sub-categories 1, 2 and 4 load 1
                // and 2, then stop at 3, so 4 is never read. A design whose ReadDefaults fails is
                // skipped without ending the loop, and the result stays true.
                if (cHatchDesignList != null)
                {
                    cHatchDesignList.Clear();
                    CyDialogDefaultsEventArgs args = null;
                    int i = 1;
                    do
                    {
                        args = new CyDialogDefaultsEventArgs();
                        args.ConfigCategory = config.Categories[A.KQ.L(52958) + i.ToString(), false];
                        if (args.ConfigCategory != null)
                        {
                            CustomHatchDesign item = new CustomHatchDesign();
                            if (item.ReadDefaults(args))
                            {
                                cHatchDesignList.Add(item);
                            }
                        }

                        i++;
                    }
                    while (args.ConfigCategory != null);
                }

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        #endregion

        #region Draw

        /// <summary>
        /// In diesebMethode wird eine Schraffuren in das übergebene Bitmap gezeichnet.
        /// </summary>
        /// <param name="bmp">Bitmap, in das die Schraffuren gezeichnet werden soll.</param>
        /// <param name="aktiveCHatchDesign">aktives Muster</param>
        public void DrawCustomHatch(Bitmap bmp, CustomHatchDesign aktiveCHatchDesign)
        {
            // A null aktiveCHatchDesign draws every design in list order, each over the previous
            // one; otherwise only designs equal to it are drawn.
            if (bmp == null)
            {
                return;
            }
            foreach (CustomHatchDesign item in this.CHatchDesignList)
            {
                if (aktiveCHatchDesign == null || item.Equals(aktiveCHatchDesign))
                {
                    this.CreateCustomHatch(bmp, item);
                }
            }
        }

        /// <summary>
        /// Die Methode holt sich ein Graphics Objekt aus dem Bitmap heraus und berechnet jeweils aus einem
        /// CustomHatchDesign eine Schraffur, die daraufhin in das Grafik gezeichnet wird.
        /// </summary>
        /// <param name="bmp">Bitmap, in das die Schraffur gezeichnet wird</param>
        /// <param name="item">zutreffeneder CustomHatchDesign zu dem jeweiligen Schraffurmuster</param>
        private void CreateCustomHatch(Bitmap bmp, CustomHatchDesign item)
        {
            // Each design gets its own Graphics on the bitmap, so the rotation and clip set here
            // don't carry over to the next design.
            using (Graphics g = Graphics.FromImage(bmp))
            {
                // Pixel size divided by dpi gives inches, and the factor turns that into the
                // millimetre page unit set next; for example, 96 px at 96 dpi gives about 25.4.
                float width = bmp.Width / g.DpiX * 25.3998f;
                float height = bmp.Height / g.DpiY * 25.3998f;
                g.PageUnit = GraphicsUnit.Millimeter;

                // DAngle is in radians: π/4 gives 45 degrees, applied as a -45 degree rotation
                // about the origin.
                float angle = (float)(item.DAngle * 180 / Math.PI);

                System.Drawing.Drawing2D.Matrix translate = new System.Drawing.Drawing2D.Matrix();
                translate.RotateAt(-angle, new System.Drawing.PointF(0, 0), MatrixOrder.Append);
                g.Transform = translate;
                // libgdiplus gives a rotated graphics' VisibleClipBounds with only part of the area or none. The
                // clip is set to the bitmap's area in the rotated coordinates, the bounds Windows Forms gives, and
                // the lines are drawn across its ClipBounds.
                using (GraphicsPath area = new GraphicsPath())
                {
                    area.AddRectangle(new RectangleF(0, 0, width, height));
                    // The inverse maps the bitmap rectangle into the rotated coordinates, and its
                    // bounding box becomes the clip, so the hatch lines cover the whole bitmap at
                    // any angle.
                    translate.Invert();
                    area.Transform(translate);
                    g.SetClip(area.GetBounds());
                }
                translate.Dispose();
                
                // DrawLine advances ypos by each line's distance; firstLine lets only the very
                // first drawn line start at the clip's top without an offset.
                double ypos = g.ClipBounds.Top;
                bool firstLine = true;

                // Each pass draws every hatch line of the design once. If no line draws in a pass,
                // the loop breaks; without that break, a design whose lines are all switched off
                // would never advance ypos.
                while ((float)ypos < g.ClipBounds.Height)
                {
                    bool lineDrawn = false;
                    foreach (CustomHatchLine line in item.CHatchLineList)
                    {
                        if (DrawLine(g, width, height, line, ref firstLine, ref ypos))
                        {
                            lineDrawn = true;
                        }
                    }
                    if (!lineDrawn)
                    {
                        break;
                    }
                }

                g.Flush();
            }
        }
    

        /// <summary>
        /// Zeichnung der jeweiligen Schraffurlinie
        /// </summary>
        /// <param name="g">aktuelles Grafikobjekt</param>
        /// <param name="w">Breite des Bitmaps</param>
        /// <param name="h">Höhe des Bitmaps</param>
        /// <param name="chatchLine">Liniensteuerdaten</param>
        /// <param name="firstLine">bool zu ersten Linienzeichnung</param>
        /// <param name="ypos">aktuelle Position des Anfangs der Linie</param>
        /// <returns>bool</returns>
        private bool DrawLine(Graphics g, float w, float h, CustomHatchLine chatchLine, ref bool firstLine, ref double ypos)
        {
            // Zeichen der Muster nur wenn Create-Flag gesetzt ist.
            if (!chatchLine.BCreate) return false;

            // Distances and deviations are multiplied by 1000 to get page units; for example,
            // DDistance 0.002 moves ypos by 2.
            double scale = 1000d;

            // zweite und folgende Linie nach gewünschtem Abstand zeichen.
            if (!firstLine)
            {
                // The offset is added before the pixel check below, so a line rejected as too
                // dense still moves ypos.
                ypos += chatchLine.DDistance * scale;
            }

            // Linienabstand auf Bildschrim < 1 Pixel ist der ausschlaggebende Parameter für Abbruch der
            // Schleife von der CreateCustmHatch-Methode aus. -> wird erst hier berechnet.
            if (chatchLine.DDistance * scale * g.DpiX / 25.4000006f < 1.00001)
            {
                // At 96 dpi, DDistance 0.002 gives 2 * 96 / 25.4 ≈ 7.6 pixels and is drawn.
                // DDistance 0.0002 gives about 0.76 pixels, so it returns here and leaves
                // firstLine unchanged.
                return false;
            }

            firstLine = false;

            #region zeichnen des Musters

            // The method returns false only for a switched-off line, a spacing under one pixel or
            // missing properties. Otherwise it returns true, even when a style lookup below finds
            // nothing and nothing is drawn.
            LineProperties lineSettings = chatchLine.LineProps;
            if (lineSettings == null) return false;

            if (lineSettings.LineStyle == LineStyle.DIN_128_21)
            {
                GDILineStyle gdiLineStyle = DrawUtil.LineStyleTable.GetGDILineStyle(lineSettings.PenStyle);

                if (gdiLineStyle != null)
                {
                    using (Pen pen = new Pen(lineSettings.LineColor))
                    {
                        pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom;
                        pen.Width = lineSettings.SetGraphicsUnitWidth(g);

                        double sliceLength = g.ClipBounds.Width;
                        // The DIN dash pattern is computed for the full clip width, which is also
                        // the length of the line drawn.
                        pen.DashPattern = gdiLineStyle.LineElement.ComputeDINLinePattern((float)sliceLength, lineSettings.Width);

                        PointF p1 = new PointF(g.ClipBounds.Left, (float)ypos);
                        PointF p2 = new PointF(g.ClipBounds.Right, p1.Y);
                        g.DrawLine(pen, p1, p2);
                    }
                }
            }
            else if (lineSettings.LineStyle == LineStyle.CustomTemplate)
            {
                // CalculateScale below is applied to a clone of the list entry, not to the entry
                // itself.
                GDIDeviationLineStyle gdiDeviationStyle = DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(lineSettings.PenStyle).Clone() as GDIDeviationLineStyle;

                if (gdiDeviationStyle != null)
                {
                    using (Pen pen = new Pen(lineSettings.LineColor))
                    {
                        pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;
                        pen.Width = lineSettings.SetGraphicsUnitWidth(g);

                        double slicelength = g.ClipBounds.Width;
                        gdiDeviationStyle.CalculateScale(chatchLine.DDeviation * scale);

                        // The points are relative to the line's start and are shifted to the
                        // clip's left edge and the current ypos.
                        BaseList<PointF> lineInfo = gdiDeviationStyle.CreateLinePoints(slicelength);
                        PointF[] points = new PointF[lineInfo.Count];
                        for (int i = 0; i < lineInfo.Count; i++)
                        {
                            points[i].X = lineInfo[i].X + g.ClipBounds.Left;
                            points[i].Y = lineInfo[i].Y + (float)ypos;
                        }

                        // This pen style is drawn one line distance higher; for example, DDistance
                        // 0.003 shifts every point up by 3.
                        if (lineSettings.PenStyle == PenStyle.Deviation_9)
                        {
                            System.Drawing.Drawing2D.Matrix translation = new System.Drawing.Drawing2D.Matrix();
                            translation.Translate(0, (float)(-chatchLine.DDistance * scale));
                            translation.TransformPoints(points);
                            translation.Dispose();
                        }
                            
                        g.DrawLines(pen, points);
                    }
                }
            }
            else
            {
                // CreatePen may return null, and then nothing is drawn, but the method still
                // returns true.
                using (Pen linepen = lineSettings.CreatePen(g))
                {
                    if (linepen != null)
                    {
                        g.DrawLine(linepen, g.ClipBounds.Left, (float)ypos, g.ClipBounds.Right, (float)ypos);
                    }
                }
            }                        
                        
            #endregion

            return true;
        }

        #endregion
    }    
}
