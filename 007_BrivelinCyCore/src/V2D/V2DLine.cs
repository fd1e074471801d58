using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Graphics2D;

namespace Brivelin.CyCore.V2D
{
    /// <summary>
    /// V2DLine implements a 2D-Line
    /// </summary>
    [Serializable()]
    public class V2DLine : V2DObject {
        /// <summary>
        /// Tolerance handed to every viewport edge intersection test for infinite lines.
        /// </summary>
        private const double IntersectTolerance = 1.0000000000000002e-10;

        protected Line2 line;
        protected LineProperties lineProperties;

        public V2DLine(Line2 line, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(behaviorFlags) {

            // Stores a copy so later changes to the caller's line do not move this object.
            this.line = new Line2(line);
            this.lineProperties = lineProperties;
        }

        public V2DLine(Line2 line, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(behaviorFlags, priority) {

            this.line = new Line2(line);
            this.lineProperties = lineProperties;
        }

        /// <summary>
        /// Create a V2DLine from a V2DLine.
        /// </summary>
        /// <param name="source"></param>
        public V2DLine(V2DLine source)
            : base(source) {

            this.line = new Line2(source.line);
            if (source.lineProperties != null) {
                // Line properties are shared by reference with the source, so a colour change on
                // one shows on the other.
                this.lineProperties = source.lineProperties;
            }
        }

        #region Constructor for deserialization
        protected V2DLine(SerializationInfo info, StreamingContext context)
            : base(info, context) {

            line = (Line2)info.GetValue("Line", typeof(Line2));
            lineProperties = (LineProperties)info.GetValue("LineProperties", typeof(LineProperties));

        }
        #endregion

        /// <summary>
        /// Unlike the public constructors, this stores the given line itself, not a copy.
        /// </summary>
        private V2DLine(Line2 line, LineProperties lineProperties)
            : base((V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable)) {
            this.line = line;
            this.lineProperties = lineProperties;
        }

        /// <summary>
        /// Creates a 2D line from a given 2D line
        /// </summary>
        /// <param name="line">The line to get the values from</param>
        /// <param name="lineProperties">line properties</param>
        /// <param name="behaviorFlags"> behaviors of the line</param>
        /// <returns>The created 2D line</returns>
        public static V2DLine CreateFromLine(Line2 line, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags) {
            // Behaviour flags set by the initializer replace the Visible and Selectable default of
            // the private constructor.
            return new V2DLine(line, lineProperties) { behaviorFlags = behaviorFlags };
        }
        #region V2DObject member

        /// <summary>
        /// Determines the bounding box for a line
        /// </summary>
        /// <param name="viewMan">The view manager containing the object</param>
        /// <param name="viewMap">The viewport on the object that should be used for the calculation</param>
        /// <returns>The bounding box around the object</returns>
        public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap) {
            // A finite line's box is just its own extent; an infinite line's box depends on the
            // viewport.
            if (!Infinite) {
                return new V2DBoundingBox(line.GetBBox());
            }

            // Falls back to the first view of the manager when no view is given; with neither, an
            // infinite line has an empty box.
            ViewMap2D viewMap2D = viewMap == null ? viewMan == null || viewMan.Count == 0 ? null : viewMap = viewMan[0] as ViewMap2D : viewMap;
            if (viewMap2D == null) return new V2DBoundingBox();

            Vector2 v1_0, v2_0;
            viewMap2D.ViewPortViewManC(out v1_0, out v2_0);

            Vector2 v1_1 = null, v2_1 = null;
            Vector2 intersect = new Vector2();
            Line2 globalLine = null;

            // The four viewport edges are tested in order top, right, bottom, left by reusing l0;
            // the first hit is kept in v1_1 and any later hit overwrites v2_1.
            Line2 l0 = new Line2(v1_0.x, v1_0.y, v2_0.x, v1_0.y);
            Line2.IntersectLineResult intersectResult = line.IntersectLine(l0, IntersectTolerance, intersect);
            // Outside also counts, so a hit on the extension of an edge is accepted as well as one
            // within it.
            if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                v1_1 = new Vector2(intersect);
                globalLine = new Line2(l0);
            }

            l0.p1.x = v2_0.x;
            l0.p1.y = v1_0.y;
            l0.p2.x = v2_0.x;
            l0.p2.y = v2_0.y;
            intersectResult = line.IntersectLine(l0, IntersectTolerance, intersect);
            if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                if (v1_1 == null) {
                    v1_1 = new Vector2(intersect);
                    globalLine = new Line2(l0);
                }
                else {
                    v2_1 = new Vector2(intersect);
                }
            }

            l0.p1.x = v2_0.x;
            l0.p1.y = v2_0.y;
            l0.p2.x = v1_0.x;
            l0.p2.y = v2_0.y;
            intersectResult = line.IntersectLine(l0, IntersectTolerance, intersect);
            if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                if (v1_1 == null) {
                    v1_1 = new Vector2(intersect);
                    globalLine = new Line2(l0);
                }
                else {
                    v2_1 = new Vector2(intersect);
                }
            }

            l0.p1.x = v1_0.x;
            l0.p1.y = v2_0.y;
            l0.p2.x = v1_0.x;
            l0.p2.y = v1_0.y;
            intersectResult = line.IntersectLine(l0, IntersectTolerance, intersect);
            if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                if (v1_1 == null) {
                    v1_1 = new Vector2(intersect);
                    globalLine = new Line2(l0);
                }
                else {
                    v2_1 = new Vector2(intersect);
                }
            }



            // Two hits give the visible chord of the line; one hit falls back to the box of that
            // viewport edge; none gives an empty box.
            if (v1_1 != null && v2_1 != null) {
            V2DBoundingBox boundingRect = new V2DBoundingBox();
            boundingRect.Add(v1_1);
            boundingRect.Add(v2_1);

                return boundingRect;
            }
            else if (v1_1 != null) {
                if (globalLine != null)
                    return new V2DBoundingBox(globalLine.GetBBox());
                else
                    return new V2DBoundingBox();
            }
            else
                return new V2DBoundingBox();
        }

        /// <summary>
        /// Determines the rectangle that the object needs to be drawn
        /// </summary>
        /// <param name="viewMan">The view manager containing the object</param>
        /// <param name="viewMap">The viewport on the object that should be used for the calculation</param>
        /// <returns>The drawing rectangle</returns>
        /// <remarks>
        /// Normally is the drawing rectangle equal to the bounding box.
        /// If the object has a pen with a width, the drawing rectangle is a little bit bigger to
        /// prevent pen traces bundles at the object.
        /// </remarks>
        public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap) {
            V2DBoundingBox boundingRect = GetBoundingBox(viewMan, viewMap);
            // Without a view manager a scale of 50 is assumed. Example: scale 50 and width 0.5
            // inflate each side by 0.025.
            double scale = viewMan == null ? 50.0 : viewMan.Scale;
            double halfLineWidth = scale * lineProperties.Width / 1000.0;
            boundingRect.Inflate(halfLineWidth);
            return boundingRect;
        }

        /// <summary>
        /// Gets all lines of the object
        /// </summary>
        /// <returns>a list of 2D-lines</returns>
        public override Line2List GetLines() {
            // A hidden line contributes no lines unless it is drawn only when selected.
            if (!this.Visible && !this.DrawSelectedOnly) {
                return null;
            }

            Line2List lines = new Line2List();
            int index = lines.Add(new Line2(line));

            return lines;
        }

        #region IPrintable member

        #region V2DObject member

        public override BaseObject CreateBaseObject(ViewMan2D viewMan2D) {
            if (viewMan2D == null) {
                throw new BaseArgumentNullException(StringKeys.ARGUMENTNULLVIEWMAN2D);
            }

            if (viewMan2D.ViewManDoc == null) {
                throw new BaseNullReferenceException(StringKeys.ERRORMSGNULLREFERENCEVIEWMANDOC);
            }

            // Objects flagged not to be saved to a symbol produce no document object.
            if (this.DontSaveToSymbol) {
                return null;
            }

            // Separate Behandlung fuer Ansicht/Schnitt
            bool inSection = viewMan2D is ViewManSection;
            Vector3 p1 = viewMan2D.ViewManCtoWC(new Vector3(line.p1));
            Vector3 p2 = viewMan2D.ViewManCtoWC(new Vector3(line.p2));
            // A line whose world end points coincide would be degenerate, so none is created.
            if (p1.NearEqual(p2)) {
                return null;
            }

            return new BaseLine(viewMan2D.ViewManDoc, inSection, p1, p2, new Line2DProperties(typeof(BaseLine), 0, this.lineProperties));
        }
        #endregion
        #endregion

        private void DrawFinite(ViewMap2D viewMap, Graphics graphics, Pen pen) {
            Point p1 = viewMap.ViewManCtoDC(line.p1);
            Point p2 = viewMap.ViewManCtoDC(line.p2);
            graphics.DrawLine(pen, p1, p2);
        }

        private void DrawInfinite(ViewMap2D viewMap, Graphics graphics, Pen pen) {

            Vector2 p1_0 = new Vector2(line.p1); // Inital points
            Vector2 p2_0 = new Vector2(line.p2);

            //Get Viewport-points
            Vector2 vector1_0 = new Vector2();
            Vector2 vector2_0 = new Vector2();

            // When printing, a non-empty clip box replaces the viewport so the infinite line spans
            // the printed area.
            if (Application.IsPrinting && viewMap.ClipBox != null && !viewMap.ClipBox.IsEmpty) {
                // a) Use given clip box
                vector1_0.CopyValuesFrom(viewMap.ClipBox.min);
                vector2_0.CopyValuesFrom(viewMap.ClipBox.max);
            }
            else {
                // b) Use View port
                viewMap.ViewPortViewManC(out vector1_0, out vector2_0);
            }

            //Check pseudo infininite line
            if (Util.NearEqual(line.p1.x, line.p2.x)) {
                // Vertical line
                p1_0.y = Util.Min(vector1_0.y, vector2_0.y);
                p2_0.y = Util.Max(vector1_0.y, vector2_0.y);
            }
            else if (Util.NearEqual(line.p1.y, line.p2.y)) {
                // Horizontal line
                p1_0.x = Util.Min(vector1_0.x, vector2_0.x);
                p2_0.x = Util.Max(vector1_0.x, vector2_0.x);
            }
            else {

                Vector2 vector1_1 = null;
                Vector2 vector2_1 = null;
                Vector2 vector3 = new Vector2();
                Line2 line2_1 = null;

                //Top 
                Line2 localLine = new Line2(vector1_0.x, vector1_0.y, vector2_0.x, vector1_0.y);
                Line2.IntersectLineResult intersectResult = line.IntersectLine(localLine, IntersectTolerance, vector3);
                if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                    vector1_1 = new Vector2(vector3);
                    line2_1 = new Line2(localLine);
                }

                //Right
                localLine.p1.x = vector2_0.x;
                localLine.p1.y = vector1_0.y;
                localLine.p2.x = vector2_0.x;
                localLine.p2.y = vector2_0.y;
                intersectResult = line.IntersectLine(localLine, IntersectTolerance, vector3);
                if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                    if (vector1_1 == null) {
                        vector1_1 = new Vector2(vector3);
                        line2_1 = new Line2(localLine);
                    }
                    else {
                        vector2_1 = new Vector2(vector3);
                    }
                }

                //Bottm
                localLine.p1.x = vector2_0.x;
                localLine.p1.y = vector2_0.y;
                localLine.p2.x = vector1_0.x;
                localLine.p2.y = vector2_0.y;
                intersectResult = line.IntersectLine(localLine, IntersectTolerance, vector3);
                if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                    if (vector1_1 == null) {
                        vector1_1 = new Vector2(vector3);
                        line2_1 = new Line2(localLine);
                    }
                    else {
                        vector2_1 = new Vector2(vector3);
                    }
                }

                //Left
                localLine.p1.x = vector1_0.x;
                localLine.p1.y = vector2_0.y;
                localLine.p2.x = vector1_0.x;
                localLine.p2.y = vector1_0.y;
                intersectResult = line.IntersectLine(localLine, IntersectTolerance, vector3);
                if (intersectResult == Line2.IntersectLineResult.LinesIntersect || intersectResult == Line2.IntersectLineResult.Outside) {
                    if (vector1_1 == null) {
                        vector1_1 = new Vector2(vector3);
                        line2_1 = new Line2(localLine);
                    }
                    else {
                        vector2_1 = new Vector2(vector3);
                    }
                }

                //Did we get intersections?
                if (vector1_1 != null && vector2_1 != null) {
                    p1_0 = vector1_1;
                    p2_0 = vector2_1;
                }
                else if (vector1_1 != null) {
                    if (line2_1 != null) {
                        p1_0 = line2_1.p1;
                        p2_0 = line2_1.p2;
                    }
                }
            }

            Point p1 = viewMap.ViewManCtoDC(p1_0);
            Point p2 = viewMap.ViewManCtoDC(p2_0);
            graphics.DrawLine(pen, p1, p2);
        }

        private void Draw(ViewMap2D viewMap, Graphics graphics, Color color) {
            Color lineColor = lineProperties.LineColor;
            try {
                // The colour is swapped in temporarily because the pen is built from the
                // properties; the finally block restores it even if drawing throws.
                lineProperties.LineColor = color;
                Pen pen = viewMap.CreateScaledPen(lineProperties, graphics, this);

                if (pen != null) {
                    using (pen) {
                        if (!Infinite) {
                            DrawFinite(viewMap, graphics, pen);
                        }
                        else {
                            DrawInfinite(viewMap, graphics, pen);
                        }
                    }
                }
            }
            finally {
                lineProperties.LineColor = lineColor;
            }
        }

        /// <summary>
        /// Draws the line
        /// </summary>
        /// <param name="viewMap">The viewport on the real object</param>
        /// <param name="graphics">The graphic object to draw to</param>
        /// <param name="drawingFlags">Flags with which the object should be drawn</param>
        public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags) {
            if (!Visible) return;
            // Objects drawn only when selected still draw normally while their owner is
            // highlighted.
            if (DrawSelectedOnly && !(DrawHighlightedOnly && owner != null && owner.IsHighlighted)) return;
            if (DrawHighlightedOnly && owner != null && !owner.IsHighlighted) return;

            Color color = lineProperties.LineColor;
            // Pale is applied after highlight, so both flags give a pale highlight colour.
            if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Highlighted)) {
                color = DrawUtil.HighlightColor;
            }
            if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Pale)) {
                color = DrawUtil.PaleColorFrom(color);
            }
            Draw(viewMap, graphics, color);
        }
        /// <summary>
        /// Draws the line highlighted with selection color
        /// </summary>
        /// <param name="viewMap">The viewport on the real object</param>
        /// <param name="graphics">The graphic object to draw to</param>
        public override void DrawSelected(ViewMap2D viewMap, Graphics graphics) {
            if (!Visible && !DrawSelectedOnly) return;
            // Objects marked to draw always normally keep their own colour when selected.
            if (!DrawAlwaysNormal) {
                Draw(viewMap, graphics, Application.Settings.Selection.SelectionColor);
            }
            else {
                Color col = lineProperties.LineColor;
                Draw(viewMap, graphics, col);
            }
        }
        #endregion

        /// <summary>
        /// Tries to snap a point to one of the points / control points of the object
        /// </summary>
        /// <param name="viewMap">The view in which the snap is processed (important for example: Snap is only made to visible objects)</param>
        /// <param name="point">The point to snap (normally the mouse position)</param>
        /// <param name="snapPoint">The snapped point</param>
        /// <param name="distance">The maximum distance to snap</param>
        /// <returns>True if something was snapped</returns>
        public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance) {
            // Infinite lines have no end points to snap to.
            if (Infinite) {
                return false;
            }

            double dist1 = point.GetDistanceTo(line.p1);
            double dist2 = point.GetDistanceTo(line.p2);
            // The nearer end point wins; on a tie the first end point is chosen.
            if (dist1 <= dist2 && dist1 <= distance) {
                if (snapPoint != null) {
                    snapPoint.CopyValuesFrom(line.p1);
                }
                return true;
            }
            if (dist1 > dist2 && dist2 <= distance) {
                if (snapPoint != null) {
                    snapPoint.CopyValuesFrom(line.p2);
                }
                return true;
            }
            return false;
        }


        /// <summary>
        /// Tries to snap a point on a line of the object
        /// </summary>
        /// <param name="viewMap">The view in which the snap is processed (important for example: Snap is only made to visible objects)</param>
        /// <param name="point">The point to snap (normally the mouse position)</param>
        /// <param name="snapLine">last snapped line</param>
        /// <param name="snapPoint">The snapped point</param>
        /// <param name="distance">The maximum distance to snap</param>
        /// <returns>True if something was snapped</returns>
        public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance) {
            // A zero-length line has no direction, so no perpendicular foot exists.
            if (line.p1.NearEqual(line.p2)) {
                return false;
            }

            Vector2 perpendicularPoint;
            try {
                perpendicularPoint = line.PerpendicularPoint(point);
            }
            catch (Exception e) {
                Logging.Log(this, StringKeys.LINEDOESNOTEXIST, e, LoggingType.ExceptionCaught);
                return false;
            }

            // For finite lines the foot must lie on the segment; infinite lines accept any foot.
            if (!Infinite) {
                if (!line.OnLineSegment(perpendicularPoint)) {
                    return false;
                }
            }

            if (distance >= point.GetDistanceTo(perpendicularPoint)) {
                if (snapLine != null) {
                    line.CopyValuesTo(snapLine);
                }
                if (snapPoint != null) {
                    snapPoint.CopyValuesFrom(perpendicularPoint);
                }

                return true;
            }
            return false;
        }

        /// <summary>
        /// Checked if the line was 'hit' by a point
        /// </summary>
        /// <param name="viewMap">The view in which the selection is processed (important for example: Selection is only made on visible objects)</param>
        /// <param name="point">The given point</param>
        /// <param name="distance">Returns the distance to the line or INFINITY</param>
        /// <returns>True if the selection was successful</returns>
        public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance) {
            Line2 globalLine = new Line2();
            Vector2 globalPoint = new Vector2();
            // Hit test reuses line snapping with the given distance as limit and returns the
            // actual distance to the foot.
            double dist = distance;
            if (this.SnapToLine(viewMap, point, globalLine, globalPoint, dist)) {
                distance = point.GetDistanceTo(globalPoint);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Checks if a rectangle hits objects
        /// </summary>
        /// <param name="viewMap">The view in which the selection is processed (important for example: Selection is only made on visible objects)</param>
        /// <param name="rect">The given rectangle</param>
        /// <param name="distance">Returns MINFLOAT or the distance to the rect or INFINITY</param>
        /// <returns>True if the select was successful</returns>
        public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance) {
            // Rectangle selection never selects a line.
            return false;
        }

        #region ICloneable member
        public override object Clone() {
            return new V2DLine(this);
        }

        #endregion

        public override void Transform(Matrix4 matrix) {
            line.Transform(matrix);
        }

        /// <summary>
        /// Fills the data structure with the values to serialize
        /// </summary>
        /// <param name="info">The SerializationInfo to fill with data.</param>
        /// <param name="context">The destination</param>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) {
            base.GetObjectData(info, context);
            info.AddValue("Line", this.line);
            info.AddValue("LineProperties", this.lineProperties);
        }
        #region Properties

        /// <summary>
        /// Gets the representing 2D line
        /// </summary>
        public Line2 Line {
            get { return line; }
        }

        /// <summary>
        /// Gets the LineProperties
        /// </summary>
        public LineProperties LineProps {
            get { return lineProperties; }
        }

        #endregion

        #region CreateDINPen
        /// <summary>
        /// Die Breite des Pens wird relativ zum Viewmanager gesetzt. Die Breite des Pen's richtet sich nach den Properties LineWidth.
        /// Die LineWidth muss in Millimeter angegeben sein.
        /// </summary>
        /// <param name="viewMap"></param>
        /// <param name="graphics"></param>
        /// <param name="lineProps"></param>
        /// <param name="ishairline">Gibt an ob die LineWidth DIN</param>
        /// <param name="pattern"></param>
        /// <returns></returns>
        public static Pen CreateDINPen(ViewMap2D viewMap, Graphics graphics, LineProperties lineProps, bool ishairline, float[] pattern) {
            try {
                // A width of about 0.01 marks a hairline request.
                if (Math.Abs(lineProps.Width - 0.01) < 0.001) {
                    ishairline = true;
                }

                double scale = viewMap.ViewMan2D.Scale;
                double coordinateScale = Util.Max(Util.Abs(viewMap.CoordinateTransformation.ScaleX), Util.Abs(viewMap.CoordinateTransformation.ScaleY));
                float originalWidth = lineProps.Width;

                Pen pen = new Pen(Color.Red);
                pen.DashStyle = DashStyle.Custom;
                
                // On screen the width is adapted to the view scale and enlarged by 4 percent; the
                // stored width is then restored because the properties are shared.
                if (!Application.IsPrinting) {
                    lineProps.Width = DrawUtil.ComputeAktivViewScaleValue(scale, coordinateScale, originalWidth) * 1.04f;
                }
                pen.Width = lineProps.SetGraphicsUnitWidth(graphics);
                lineProps.Width = originalWidth;

                // Pens under one device unit are treated as hairlines; printing always draws the
                // exact width.
                if (pen.Width < 1) ishairline = true;
                if (Application.IsPrinting) ishairline = false; // Bei der Ausgabe sollen keine HairLines-Optimierungen vorgenommen werden. Immer genau zeichnen!!!
                pen.Color = lineProps.LineColor;

                float factor = 1;
                // A hairline pen is drawn one unit wide, and its real width is kept as a factor so
                // dashes stay at their true length.
                if (ishairline) {
                    //If we get a line with a width close to zero,
                    //we give the pen a width of one and we draw
                    //with the original width respectively dash pattern.
                    float penWidth = pen.Width;
                    pen.Width = 1;
                    factor = penWidth;
                }

                // GDI+ dash lengths are multiples of the pen width, so the pattern is divided by
                // the line width. Example: width 0.5 and factor 1 double every entry.
                double patternScale = 1.0D / originalWidth * factor;

                // The caller's pattern array is rescaled in place, so the same array must not be
                // passed twice.
                for (int i = 0; i < pattern.Length; i++) {
                    pattern[i] = (pattern[i] * (float)patternScale);
                }

                pen.DashPattern = pattern;

                return pen;
            }
            catch (Exception exc) {
                // Any failure is logged and yields no pen, which callers skip.
                Logging.Log(null, exc.StackTrace, LoggingType.ExceptionCaught);
                return null;
            }
        }
        #endregion
    }
}
