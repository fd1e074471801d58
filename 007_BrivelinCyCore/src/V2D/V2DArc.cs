/*
 * Draws an arc held as a polygon: it first fills the contours with the fill brush, then strokes
 * each contour as an open polyline with the line pen. All drawing happens in device coordinates
 * from viewMap.ViewManCtoDC. Construction, serialization and the geometry come from V2DPolygon;
 * Clone goes through the copy constructor, so the copy keeps its V2DArc type. Any exception inside
 * Draw is logged and swallowed, so a failing brush or path leaves the arc partly or wholly undrawn
 * instead of stopping the caller.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.V2D
{
    /// <summary>Implements a 2D arc.</summary>
    [Serializable]
    public class V2DArc : V2DPolygon
    {
        //	*****
        //	*	PROTECTED
        protected V2DArc(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        //	*****
        //	*	PUBLIC
        public V2DArc(Poly2 poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags)
        {
        }
        public V2DArc(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
            : base(poly, fillProperties, lineProperties, behaviorFlags)
        {
        }
        public V2DArc(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags, int priority)
            : base(poly, fillProperties, lineProperties, behaviorFlags, priority)
        {
        }
        public V2DArc(V2DArc source)
            : base(source)
        {
        }

        public override object Clone()
        {
            return new V2DArc(this);
        }

        protected override void Draw(ViewMap2D viewMap, Graphics graphics)
        {
            try
            {
                Brush brush = null;
                // A custom hatch brush is built against the view and graphics; its out bounds and
                // shift vector are not used here.
                if (fillProperties.FillStyle == FillStyle.CustomHatch)
                {
                    Rectangle rect;
                    PointF shiftVector;
                    brush = CreateCutomHatchBrush(viewMap, graphics, out rect, out shiftVector);
                }
                else
                {
                    brush = fillProperties.CreateBrush();
                }
                // A null brush means no fill; the outline below is drawn either way.
                if (brush != null)
                {
                    using (brush)
                    using (GraphicsPath gPath = new GraphicsPath())
                    {
                        List<Point> points = new List<Point>();
                        foreach (Poly2 poly in poly.Contours)
                        {
                            // Contours with fewer than three points cannot enclose an area, so
                            // they are left out of the fill and out of the bounds used to fit the
                            // brush.
                            if (poly.PointCount > 2)
                            {
                                Point[] dcPolygon = new Point[poly.PointCount];
                                for (int n = 0; n < poly.PointCount; n++)
                                {
                                    dcPolygon[n] = viewMap.ViewManCtoDC(poly.Points[n]);
                                }
                                gPath.AddPolygon(dcPolygon);
                                // Collects every filled device point so the brush can be fitted to
                                // the bounds of all contours together, not just one.
                                points.AddRange(dcPolygon);
                            }
                        }

                        if (fillProperties.IsTransformableBrush(brush))
                        {
                            Rectangle rect = DrawUtil.ComputeBounds(points.ToArray());
                            fillProperties.TransformBrush(brush, rect);
                        }
                        // Runs for every brush, after any fitting transform and just before the
                        // fill.
                        V2DPolygon.ScaleTextureToPrinterPage(graphics, brush);
                        graphics.FillPath(brush, gPath);
                    }
                }

                Pen linePen = null;
                if (lineProperties.LineStyle == LineStyle.CustomTemplate)
                {
                    // A custom template pen is scaled with a horizontal sample line of length 10
                    // as its object argument, not with this arc.
                    V2DObject obj = new V2DLine(new Line2(0.0, 0.0, 10, 0.0), lineProperties, V2DObjectBehaviorFlags.None);
                    linePen = viewMap.CreateScaledPen(lineProperties, graphics, obj);
                }
                else
                {
                    linePen = viewMap.CreateScaledPen(lineProperties, graphics);
                }
                if (linePen != null)
                {
                    using (linePen)
                    {
                        Point[] dcPolygon;
                        foreach (Poly2 poly in poly.Contours)
                        {
                            dcPolygon = new Point[poly.PointCount];
                            for (int n = 0; n < poly.PointCount; n++)
                            {
                                dcPolygon[n] = viewMap.ViewManCtoDC(poly.Points[n]);
                            }
                            // DrawLines does not join the last point back to the first, so the
                            // outline stays open while the fill above is closed.
                            graphics.DrawLines(linePen, dcPolygon);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // Only the stack trace is logged, not the exception message.
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }
    }
}
