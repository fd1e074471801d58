/*
 * Fills the strip between two segments with a deviation pattern. GDIDeviationLineStyle builds the
 * pattern from both segments, or from the first segment's length when there is no second one. The
 * pattern is stored in a local frame that starts at line.p1 and runs along the first segment. For
 * drawing, the pattern is rendered as a polyline into an off-screen bitmap covering the visible
 * part of the strip, wrapped in a TextureBrush, and used to fill the polygon from
 * GetInsulationPoly, so it appears only inside that polygon. GetPoints, GetPoints3 and GetLines
 * place the same pattern in world coordinates without drawing.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// This is a scaleable line with insulation IFC describes how to model something like deviations between two lines
	/// </summary>
	[Serializable]
	public class V2DInsulationLine : V2DLine
	{
        /// <summary>
        /// The 2nd line of the insulation.
        /// </summary>
        private Line2 line2;
        /// <summary>
		/// Describes the deviations of the scaleable line
		/// </summary>
		protected GDIDeviationLineStyle deviations = new GDIDeviationLineStyle();
	
		/// <summary>
		/// Pattern points in a local frame that starts at line.p1 and runs along the first segment.
		/// UpdateLinePoints rebuilds this list.
		/// </summary>
		private BaseList<PointF> linePoints = new BaseList<PointF>();

		public V2DInsulationLine(Line2 line1, Line2 line2, LineProperties lineProperties,
                                GDIDeviationLineStyle deviations, V2DObjectBehaviorFlags behaviorFlags)
            : base(line1, lineProperties, behaviorFlags)
        {
            this.deviations = deviations;
            // A null second line is accepted. The object then keeps only the first segment, and
            // UpdateLinePoints uses its length alone. What is stored is the result of Clone, not
            // the caller's reference.
            if (line2 != null)
                this.line2 = line2.Clone() as Line2;
            // Must run after line2 is set, because it picks how to build the pattern from whether
            // line2 is null.
            UpdateLinePoints();
        }

        public V2DInsulationLine(Line2 line1, Line2 line2, LineProperties lineProperties,
                                GDIDeviationLineStyle deviations, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(line1, lineProperties, behaviorFlags, priority)
        {
            this.deviations = deviations;
            if (line2 != null)
                this.line2 = line2.Clone() as Line2;
            UpdateLinePoints();
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        public V2DInsulationLine(V2DInsulationLine source)
            : base(source)
        {
            // The second line is copied so the clone can build its insulation polygon.
            if (source.line2 != null)
                line2 = source.line2.Clone() as Line2;
            // Fills this instance's own style object from the source's, and builds the point list
            // into a new list object.
            deviations.CopyValuesFrom(source.deviations);
            linePoints = new BaseList<PointF>(source.linePoints);
        }

		/// <summary>
		/// Construction by deserialization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		protected V2DInsulationLine(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Reads under the same keys that GetObjectData writes.
			deviations = (GDIDeviationLineStyle)info.GetValue(A.UA.L(34477), typeof(GDIDeviationLineStyle));
			// If the point list can't be read, UpdateLinePoints rebuilds it. line2 is still null
			// at this point, so only the first segment's length is used.
			try
			{
				linePoints = (BaseList<PointF>)info.GetValue(A.UA.L(34498), typeof(BaseList<PointF>));
			}
			catch
			{
				UpdateLinePoints();
			}
		}

        #region Line tools methods

        /// <summary>
        /// Scratch vector shared by every instance, overwritten for each pattern point in
        /// CreateLinePointsWC.
        /// </summary>
        private static Vector2 p = new Vector2();

        private void UpdateLinePoints()
        {
            // The single-segment overload gets only the length; the two-segment overload gets the
            // Line property and line2.
            if (line2 == null)
                linePoints = deviations.CreateLinePoints(line.Length);
            else
                linePoints = deviations.CreateLinePoints(Line, line2);
        }

        /// <summary>
        /// Places the pattern in world coordinates with the same rotation and translation as
        /// GetLines, but returns the points themselves. It has no visibility or view check, and
        /// logged exceptions give null.
        /// </summary>
        public PointF[] GetPoints()
        {
            try
            {
                {
                    Line2List lines = new Line2List();

                    PointF origin = new PointF(0, 0);
                    PointF start = new PointF((float)line.p1.x, (float)line.p1.y);
                    double dx = line.p2.x - line.p1.x;
                    double dy = line.p2.y - line.p1.y;
                    // Direction of the first segment in degrees. For example, p1 (0,0) and p2
                    // (-4,0) give 180, so pattern point (1,0) lands at (-1,0).
                    float alpha = (float)(Math.Atan2(dy, dx) * 180.0 / Math.PI);

                    // Rotation about the origin comes first, then translation by line.p1, because
                    // both are appended to the matrix.
                    Matrix m = new Matrix();
                    m.RotateAt(alpha, origin, MatrixOrder.Append);
                    m.Translate(start.X - origin.X, start.Y - origin.Y, MatrixOrder.Append);

                    // Transform all points
                    PointF[] pfarray = new PointF[linePoints.Count];
                    for (int i = 0; i < linePoints.Count; i++)
                    {
                        pfarray[i] = linePoints[i];
                    }
                    m.TransformPoints(pfarray);
                    m.Dispose();

                    return pfarray;
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// Returns one Vector3 per pattern point, each fed to the matrix with z 0. Exceptions are
        /// logged and give null.
        /// </summary>
        public Vector3[] GetPoints3()
        {
            try
            {
                {
                    Line2List lines = new Line2List();
        
                    double dx = line.p2.x - line.p1.x;
                    double dy = line.p2.y - line.p1.y;

                    // The angle stays in radians here and is negated before RotationZ. The
                    // rotation is then multiplied with a translation to line.p1.
                    Matrix34 transformationMatrix = Matrix34.RotationZ(-Math.Atan2(dy, dx)) * Matrix34.Translation(line.p1.x, line.p1.y, 0);

                    // Transform all points
                    Vector3[] pfarray = new Vector3[linePoints.Count];
                    for (int i = 0; i < linePoints.Count; i++)
                    {
                        pfarray[i] = transformationMatrix.MultPoint(linePoints[i].X, linePoints[i].Y, 0);
                    }

                    return pfarray;
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return null;
            }
        }

        public override Line2List GetLines()
        {
            try
            {
                // Returns null for hidden objects or a non-2D view. GetBoundingBox then falls back
                // to the base box.
                if (!Visible && !DrawSelectedOnly) return null;

                if (!(Application.ActiveViewMap is ViewMap2D))
                    return null;
                else
                {
                    Line2List lines = new Line2List();

                    PointF origin = new PointF(0, 0);
                    PointF start = new PointF((float)line.p1.x, (float)line.p1.y);
                    double dx = line.p2.x - line.p1.x;
                    double dy = line.p2.y - line.p1.y;
                    float alpha = (float)(Math.Atan2(dy, dx) * 180.0 / Math.PI);

                    Matrix m = new Matrix();
                    m.RotateAt(alpha, origin, MatrixOrder.Append);
                    m.Translate(start.X - origin.X, start.Y - origin.Y, MatrixOrder.Append);

                    // Transform all points
                    PointF[] pfarray = new PointF[linePoints.Count];
                    for (int i = 0; i < linePoints.Count; i++)
                    {
                        pfarray[i] = linePoints[i];
                    }
                    m.TransformPoints(pfarray);
                    m.Dispose();

                    // Consecutive points give consecutive segments: n points give n-1 lines, and
                    // fewer than two give an empty list.
                    for (int i = 1; i < pfarray.Length; i++)
                    {
                        int j = lines.Add(new Line2(
                        pfarray[i - 1].X,
                        pfarray[i - 1].Y,
                        pfarray[i].X,
                        pfarray[i].Y));
                    }
                    return lines;
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return null;
            }
        }

        public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
        {
            // Falls back to the base box when GetLines returns null.
            Line2List lines = Infinite ? null : GetLines();
            // Infinite objects never call GetLines.
            if (lines != null)
                return new V2DBoundingBox(lines.GetBBox());
            else
                return base.GetBoundingBox(viewMan, viewMap);
        }

        #endregion

        #region Drawing methods

        private void DrawLine(ViewMap2D viewMap, Graphics graphics, Color lineColor)
        {
            try
            {
                // Exceptions from building or filling the polygon are logged here, and drawing is
                // skipped for this call.
                DrawInsulationWithVisibilityCheck(viewMap, graphics, lineColor);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        private void DrawInsulationWithVisibilityCheck(ViewMap2D viewMap, Graphics graphics, Color lineColor)
        {
            Poly2 polygon = GetInsulationPoly();
            // A strip with fewer than three corners left after duplicate removal has no area to
            // fill.
            if (polygon.Points.Count < 3)
                return;                
            
            PointF loffset;
            Rectangle rect;

            // Gives a TextureBrush holding the pattern drawn for the visible rectangle rect. It is
            // null when the strip is off-screen, has zero size or drawing failed.
            Brush bgbrush = DrawBackground(viewMap, graphics, lineColor, polygon, out rect, out loffset) as TextureBrush;

            if (bgbrush == null)
                return;
            
            using (bgbrush)
            {
                Point[] p = GetViewPoints(viewMap, polygon);
                // One device point or none cannot be filled.
                if (p == null || p.Length <= 1)
                    return;

                TextureBrush tb = null;
                if (bgbrush != null) tb = bgbrush as TextureBrush;
                if (tb != null)
                {
                    // The texture starts at the bitmap's top-left, which corresponds to device
                    // position (rect.Left, rect.Top). Shifting it there lines the pattern up with
                    // where it was drawn.
                    tb.TranslateTransform(rect.Left, rect.Top, MatrixOrder.Append);
                    // Applies V2DPolygon's printer-page scaling to the texture before filling.
                    V2DPolygon.ScaleTextureToPrinterPage(graphics, tb);
                }

                // Filling with the texture paints the pattern only inside the polygon; pattern
                // parts outside the strip stay unpainted.
                graphics.FillPolygon(bgbrush, p);
            }
        }

        /// <summary>
        /// Renders the pattern into a bitmap the size of the visible part of the polygon's bounding
        /// box and returns it as a TextureBrush. r receives that part in device coordinates.
        /// Returns null when nothing is visible or on error.
        /// </summary>
        private Brush DrawBackground(ViewMap2D viewMap, Graphics graphics, Color lineColor, Poly2 polygon, out Rectangle r, out PointF loffset)
        {
            Bitmap bitmap = null;
            Graphics softGraphics = null;

            r = Rectangle.Empty;
            loffset = PointF.Empty;
            Color oldcol = lineProperties.LineColor;

            try
            {
                BBox2 bbx = polygon.GetBBox();

                // No overlap with the visible clip bounds means there is nothing to draw.
                if (!V2DPolygon.TryCalculatingIntersectionOfBBox2AndVisibleClipBounds(viewMap, graphics, bbx, out r, out loffset))
                    return null;

                // A Bitmap with zero width or height cannot be created, so such an overlap is
                // skipped.
                if (r.Width == 0 || r.Height == 0)
                    return null;

                Rectangle relRect = new Rectangle(0, 0, r.Width, r.Height);


                // Calculating the origin position

                PointF origin = (PointF)viewMap.ViewManCtoDC(new Vector2(0, 0));
                bitmap = new Bitmap(relRect.Width, relRect.Height, PixelFormat.Format32bppArgb);
                using (bitmap)
                {
                    softGraphics = Graphics.FromImage(bitmap);
                    softGraphics.Transform = new Matrix();
                    // Shifting by -r.Left, -r.Top maps device point (r.Left, r.Top) to bitmap
                    // pixel (0,0). For example, with r at (200,100), device point (250,130) is
                    // drawn at (50,30).
                    softGraphics.TranslateTransform(-r.Left, -r.Top);

                    // The colour is placed in lineProperties only so that CreateScaledPen uses it;
                    // the finally block restores the old one.
                    lineProperties.LineColor = lineColor;
                    Pen bgpen = viewMap.CreateScaledPen(lineProperties, graphics, this);
                    if (bgpen != null)
                        using (bgpen)
                        {
                            Point[] p;
                            // Device-space pattern points, drawn into the bitmap through the
                            // shifted transform.
                            CreateLinePoints(viewMap, out p);

                            if (p.Length > 0)
                                softGraphics.DrawLines(bgpen, p);
                        }


                    TextureBrush tb = null;
                    // relRect covers the whole bitmap, so the brush uses all of it.
                    if (bitmap != null)
                        tb = new TextureBrush(bitmap, relRect);
                    return tb;
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return null;
            }
            finally
            {
                // Runs on every path after the try starts, including early returns and exceptions;
                // softGraphics is still null if the bitmap was never reached.
                if (softGraphics != null)
                {
                    softGraphics.Dispose();
                    softGraphics = null;
                }

                lineProperties.LineColor = oldcol;
            }
        }

        private Point[] GetViewPoints(ViewMap2D viewMap, Poly2 polygon)
        {
            // Converts each polygon corner to device coordinates for FillPolygon.
            Point[] p = new Point[polygon.Points.Count];
            for (int i = 0; i < polygon.PointCount; i++)
                p[i] = viewMap.ViewManCtoDC(polygon.Points[i]);
            return p;
        }

        /// <summary>
        /// Gets the insulation polygone of the both lines
        /// </summary>
        private Poly2 GetInsulationPoly()
        {
            // Corners start with the first segment's endpoints. The endpoints of line2 follow in
            // the order chosen below.
            Poly2 p = new Poly2();

            p.Points.Add(line.p1);
            int i = p.Points.Add(line.p2);
            
            // Check if the points of the 2nd lines are in the right order
            double l1 = Vector2.CalcLambdaPlumb(line2.p1, line.p1, line.p2);
            double l2 = Vector2.CalcLambdaPlumb(line2.p2, line.p1, line.p2);

            // If l2 > l1, line2.p2 is added before line2.p1, giving line.p1, line.p2, line2.p2,
            // line2.p1; otherwise, including equal lambdas, line2.p1 comes first. Either way,
            // line.p2 is followed by the line2 endpoint with the larger lambda.
            if (l2 > l1)
            {
                p.Points.Add(line2.p2);
                p.Points.Add(line2.p1);
            }
            else
            {
                int j = p.Points.Add(line2.p1);
                int k = p.Points.Add(line2.p2);
            }

            // Near-coincident corners are removed with tolerance 1E-7 before closing. The caller
            // then rejects a result with fewer than three points.
            p.RemoveDuplicates(1E-7);
            p.Closed = true;

            return p;
        }
        #endregion

        #region Tools

        public void CreateLinePoints(ViewMap2D viewMap, out Point[] points)
        {
            // Without a view map an empty array is returned.
            if (viewMap == null)
            { points = new Point[0]; return; 
            }

            // Device position of the world origin, used as the pivot in CreateLinePointsWC.
            PointF p0 = (PointF)viewMap.ViewManCtoDC(new Vector2());
            PointF p1 = (PointF)viewMap.ViewManCtoDC(line.p1);
            PointF p2 = (PointF)viewMap.ViewManCtoDC(line.p2);

            CreateLinePointsWC(viewMap, p0, p1, p2, out points);
        }
        
        public void CreateLinePointsWC(ViewMap2D viewMap, PointF p0, PointF p1, PointF p2, out Point[] points)
        {
            float dx = p2.X - p1.X;
            float dy = p2.Y - p1.Y;
            // A squared device length below 1e-7 leaves no direction to rotate by, so no points
            // are returned.
            if (dx * dx + dy * dy < 0.0000001f)
            {
                points = new Point[0];
                return;
            }
            float alpha = (float)(Math.Atan2(dy, dx) * 180.0 / Math.PI);

            Matrix m = new Matrix();
            m.RotateAt(alpha, p0, MatrixOrder.Append);
            m.Translate(p1.X - p0.X, p1.Y - p0.Y, MatrixOrder.Append);

            // Each pattern point is converted with ViewManCtoDC through the shared scratch vector.
            // The whole integer array is then rotated about p0 and shifted by p1 - p0.
            points = new Point[linePoints.Count];
            for (int i = 0; i < linePoints.Count; i++)
            {
                p.x = linePoints[i].X;
                p.y = linePoints[i].Y;
                points[i] = viewMap.ViewManCtoDC(p);
            }
            m.TransformPoints(points);
            m.Dispose();
        }
        #endregion

		/// <summary>
		/// Draws a normal line including deviations
		/// </summary>
        public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
		{
            try
            {
                // Drawing needs Visible plus either DrawSelectedOnly off or, under
                // DrawHighlightedOnly, a highlighted owner. The next check also skips an
                // unhighlighted owner when DrawHighlightedOnly is set.
                if (Visible)
                    if (!DrawSelectedOnly || (DrawHighlightedOnly && owner != null && owner.IsHighlighted))
                    {
                        if (DrawHighlightedOnly && owner != null && !owner.IsHighlighted)
                            return;

                        DrawLine(viewMap, graphics, LineProps.LineColor);
                    }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
		}

 
        /// <summary>
        /// Draws the selected line including deviations
        /// </summary>
        public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
        {
            if (Visible || DrawSelectedOnly) // during mouse captue when moving
            {
                // The selection colour comes from the application settings; DrawAlwaysNormal keeps
                // the line's own colour instead.
                if (!DrawAlwaysNormal)
                    DrawLine(viewMap, graphics, Application.Settings.Selection.SelectionColor);
                else
                {
                    Color alwaysNormalColor = lineProperties.LineColor;
                    DrawLine(viewMap, graphics, alwaysNormalColor);
                }
            }
        }
		
		public override object Clone()
		{
			return new V2DInsulationLine(this);
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            base.GetObjectData(info, context);
			// Same keys the deserialization constructor reads.
			info.AddValue(A.UA.L(34477), deviations);
			info.AddValue(A.UA.L(34498), linePoints);
		}

		/// <summary>
		/// Gets the deviation class for this deviation line
		/// </summary>
		public GDIDeviationLineStyle Deviations
		{
			get { return deviations; }
		}

        /// <summary>
        /// Gets the point list of this deviation line
        /// </summary>
        public BaseList<PointF> LinePoints
        {
            // Returns the live list, so edits through it affect later drawing and the results of
            // GetPoints and GetLines.
            get { return linePoints; }
        }

        /// <summary>
        /// Creates a DIN pen. Pen is hairline when the line width is 0.01.
        /// </summary>
        public static Pen CreateDINPen(ViewMap2D viewMap, Graphics graphics, LineProperties lineProps, bool ishairline, float[] pattern)
        {
            try
            {
                // Widths strictly between 0.009 and 0.011 force hairline mode; for example 0.0105
                // qualifies and 0.012 does not.
                if (Math.Abs(lineProps.Width - 0.01) < 0.001)
                    ishairline = true;

                // Calc the drawing scale
                double aktivScale = viewMap.ViewMan2D.Scale;
                // The larger absolute axis scale stays non-negative even for mirrored views.
                double zoomMini = Util.Max(Util.Abs(viewMap.CoordinateTransformation.ScaleX), Util.Abs(viewMap.CoordinateTransformation.ScaleY));

                // scale the deviation width
                float oldWidth = lineProps.Width;

                Pen p = new Pen(Color.Red);
                p.DashStyle = DashStyle.Solid;

                // The scaled width, enlarged by 4 percent, is stored in lineProps only for
                // SetGraphicsUnitWidth, which returns the pen width. The original is restored
                // right after.
                lineProps.Width = DrawUtil.ComputeAktivViewScaleValue(aktivScale, zoomMini, oldWidth) * 1.04f;

                p.Width = lineProps.SetGraphicsUnitWidth(graphics);

                lineProps.Width = oldWidth;

                p.Color = lineProps.LineColor;

                p.EndCap = p.StartCap = LineCap.Round;

                // Hairline mode replaces the computed width with 0.5.
                if (ishairline)
                p.Width = 0.5f;

                return p;
            }
            catch (Exception e)
            {
                // Static method, so it is logged with no owner object. Callers get null and must
                // check the pen.
                Logging.Log(null, e.StackTrace, LoggingType.Error);
                return null;
            }
        }
    }
}
