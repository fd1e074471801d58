/*
 * Stores a straight segment together with a pattern of deviation points, and places that pattern
 * onto the segment whenever it is queried or drawn. The pattern lives in a local frame where the
 * segment starts at the origin and runs along positive X. GDIDeviationLineStyle builds it from the
 * segment length in the constructors, in SetLine and as the fallback during deserialization.
 * GetLines and GetBoundingBox rotate and translate the pattern in world coordinates. Draw and
 * DrawSelected go through DrawLine and CreateLinePoints, which map the pattern into device
 * coordinates using a static scratch vector shared by all instances.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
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
	/// This is a scaleable line with scaleable deviations
	/// </summary>
	[Serializable]
	public class V2DDeviationLine : V2DLine
	{
		/// <summary>
		/// Describes the deviations of the scaleable line
		/// </summary>
		protected GDIDeviationLineStyle deviations = new GDIDeviationLineStyle();
	
		/// <summary>
		/// Pattern points in the local frame, with X along the segment from line.p1 and Y across
		/// it. Only the constructors, the deserialization fallback and SetLine regenerate this
		/// list.
		/// </summary>
		private BaseList<PointF> linePoints = new BaseList<PointF>();

        public V2DDeviationLine(Line2 line, LineProperties lineProperties,
                                GDIDeviationLineStyle deviations, V2DObjectBehaviorFlags behaviorFlags)
            : base(line, lineProperties, behaviorFlags)
        {
            this.deviations = deviations;
            // Only the length is passed here; direction and position are applied later by GetLines
            // and CreateLinePointsWC.
            linePoints = this.deviations.CreateLinePoints(line.Length);
        }

        public V2DDeviationLine(Line2 line, LineProperties lineProperties,
                                GDIDeviationLineStyle deviations, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(line, lineProperties, behaviorFlags, priority)
        {
            this.deviations = deviations;
            linePoints = this.deviations.CreateLinePoints(line.Length);
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        public V2DDeviationLine(V2DDeviationLine source)
            : base(source)
        {
            // Fills this instance's own style object from the source's, and builds a new list
            // object from the source's points instead of sharing the source's list reference.
            deviations.CopyValuesFrom(source.deviations);
            linePoints = new BaseList<PointF>(source.linePoints);
        }

		/// <summary>
		/// Construction by deserialization
		/// </summary>
		/// <param name="info">Serialization info</param>
		/// <param name="context">Serialization context</param>
		protected V2DDeviationLine(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Reads under the same keys that GetObjectData writes.
			deviations = (GDIDeviationLineStyle)info.GetValue(A.UA.L(34477), typeof(GDIDeviationLineStyle));
			// If the point list can't be read, it is rebuilt from the deserialized style and the
			// base line's length.
			try
			{
				linePoints = (BaseList<PointF>)info.GetValue(A.UA.L(34498), typeof(BaseList<PointF>));
			}
			catch
			{
				linePoints = deviations.CreateLinePoints(line.Length);
			}
		}

        #region Line tools methods

        /// <summary>
        /// Scratch vector shared by every instance; CreateLinePointsWC overwrites its x and y for
        /// each pattern point before converting it.
        /// </summary>
        private static Vector2 p = new Vector2();

        public override Line2List GetLines()
        {
            // Any exception is logged and gives null, the same result as a hidden line.
            try
            {
                // Returns null rather than an empty list. Callers such as GetBoundingBox
                // must check the result.
                if (!Visible && !DrawSelectedOnly) return null;

                // Outside a 2D view no lines are produced, so GetBoundingBox falls back to the
                // base box.
                if (!(Application.ActiveViewMap is ViewMap2D))
                    return null;
                else
                {
                    Line2List lines = new Line2List();

                    PointF origin = new PointF(0, 0);
                    PointF start = new PointF((float)line.p1.x, (float)line.p1.y);
                    double dx = line.p2.x - line.p1.x;
                    double dy = line.p2.y - line.p1.y;
                    // Direction angle in degrees, as Matrix.RotateAt expects. For example, p1
                    // (10,0) and p2 (10,5) give dx 0, dy 5 and alpha 90.
                    float alpha = (float)(Math.Atan2(dy, dx) * 180.0 / Math.PI);

                    // Rotation about the origin is applied first, then translation to line.p1,
                    // because both are appended. Continuing the example, pattern point (5,0) turns
                    // to (0,5) and then moves to (10,5), the end of the line.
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

                    // Consecutive points become segments, so n points give n-1 lines. Fewer than
                    // two points give an empty list, not null.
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
            // When GetLines yields no list (invisible line or inactive 2D view), the base
            // bounding box is used.
            Line2List lines = Infinite ? null : GetLines();
            // Infinite objects never call GetLines; they and null results both use the base box.
            if (lines != null)
                return new V2DBoundingBox(lines.GetBBox());
            else
                return base.GetBoundingBox(viewMan, viewMap);
        }

        #endregion

        #region Drawing methods

        private void DrawLine(ViewMap2D viewMap, Graphics graphics, Color lineColor)
        {
            // The requested colour is swapped into lineProperties only so that CreateScaledPen
            // picks it up. The finally block restores the old colour even when drawing throws.
            Color oldcol = lineProperties.LineColor;

            try
            {
                lineProperties.LineColor = lineColor;
                Pen bgpen = viewMap.CreateScaledPen(lineProperties, graphics, this);

                if (bgpen != null)
                    using (bgpen)
                    {
                        Point[] p;
                        // Empty when there is no view map or when the segment collapses to almost
                        // nothing on screen.
                        CreateLinePoints(viewMap, out p);

                        if (p.Length > 0)
                            graphics.DrawLines(bgpen, p);
                    }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            finally
            {
                lineProperties.LineColor = oldcol;
            }
        }

        #endregion

        #region Tools

        public void SetEndPoints(Vector2 p1, Vector2 p2)
        {
            // Only the endpoints change here. Unlike SetLine, linePoints are not regenerated, so
            // the pattern keeps the length it was built for.
            line.p1 = p1;
            line.p2 = p2;
        }

        public void CreateLinePoints(ViewMap2D viewMap, out Point[] points)
        {
            // Without a view map there is nothing to map to, so an empty array is returned.
            if (viewMap == null)
            { points = new Point[0]; return; 
            }

            // p0 is the device position of the world origin and becomes the pivot of the rotation
            // in CreateLinePointsWC.
            PointF p0 = (PointF)viewMap.ViewManCtoDC(new Vector2());
            PointF p1 = (PointF)viewMap.ViewManCtoDC(line.p1);
            PointF p2 = (PointF)viewMap.ViewManCtoDC(line.p2);

            CreateLinePointsWC(viewMap, p0, p1, p2, out points);
        }
        
        public void CreateLinePointsWC(ViewMap2D viewMap, PointF p0, PointF p1, PointF p2, out Point[] points)
        {
            float dx = p2.X - p1.X;
            float dy = p2.Y - p1.Y;
            // A squared device length below 1e-7 leaves no usable direction, so no points are
            // produced.
            if (dx * dx + dy * dy < 0.0000001f)
            {
                points = new Point[0];
                return;
            }
            // The angle is measured between the device-space endpoints, so it already includes any
            // axis flip of the view mapping.
            float alpha = (float)(Math.Atan2(dy, dx) * 180.0 / Math.PI);

            Matrix m = new Matrix();
            m.RotateAt(alpha, p0, MatrixOrder.Append);
            m.Translate(p1.X - p0.X, p1.Y - p0.Y, MatrixOrder.Append);

            // Each pattern point is first converted with ViewManCtoDC. The whole Point array is
            // then rotated about p0 and shifted by p1 - p0, with results held as integer
            // coordinates.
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
                // unhighlighted owner when DrawHighlightedOnly is set. Exceptions are logged and
                // not rethrown.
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
                // the line's own colour instead. DrawLine logs its own exceptions.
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
			return new V2DDeviationLine(this);
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            base.GetObjectData(info, context);
			// Keys match those read by the deserialization constructor.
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
            // Returns the field itself, so changes made through it show up in later GetLines and
            // drawing calls.
            get { return linePoints; }
        }

        /// <summary>
        /// Creates a DIN pen. Pen is hairline when the line width is 0.01.
        /// </summary>
        public static Pen CreateDINPen(ViewMap2D viewMap, Graphics graphics, LineProperties lineProps, bool ishairline, float[] pattern)
        {
            try
            {
                // A width within 0.001 of 0.01 forces hairline mode; for example 0.0105 qualifies
                // and 0.012 does not.
                if (Math.Abs(lineProps.Width - 0.01) < 0.001)
                    ishairline = true;

                // Calc the drawing scale
                double aktivScale = viewMap.ViewMan2D.Scale;
                // Uses the larger absolute axis scale of the coordinate transformation, which
                // stays non-negative for mirrored views.
                double zoomMini = Util.Max(Util.Abs(viewMap.CoordinateTransformation.ScaleX), Util.Abs(viewMap.CoordinateTransformation.ScaleY));

                // scale the deviation width
                float oldWidth = lineProps.Width;

                Pen p = new Pen(Color.Red);
                p.DashStyle = DashStyle.Solid;

                // The scaled width, enlarged by 4 percent, sits in lineProps only long enough for
                // SetGraphicsUnitWidth to turn it into the pen width. The original is restored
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

        /// <summary>
        /// Sets a new line between the given points and recreates the deviation points
        /// </summary>
        internal void SetLine(Vector2 start, Vector2 end)
        {
            SetLine(new Line2(start, end));
        }

        /// <summary>
        /// Sets a new line and recreates the deviation points
        /// </summary>
        internal void SetLine(Line2 newLine)
        {
            try
            {
                line = newLine;
                // The points are rebuilt from the new length. If that throws, the new line is
                // already stored and the exception is only logged.
                linePoints = deviations.CreateLinePoints(newLine.Length);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }
    }
}
