/*
 * Measuring cursor for a ToolUValueLength tool of type Distance. With one point picked, it draws a
 * measure line from the start point to the mouse. With two points, it draws a line parallel to
 * them, offset toward the side the mouse is on by the mouse's perpendicular distance, and stores
 * that line's ends in the tool's MeasurePoints. Geometry is computed in view-manager 2D
 * coordinates, then converted to world and device coordinates and drawn in XOR mode.
 */
using System;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Measurement;
using Brivelin.CyCore.Collections;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    /// <summary>
    /// Defines my tools cursor for measuring distances 
    /// </summary>
    public class ToolsCursorMeasure : Cursor
    {

        public ToolsCursorMeasure(Tool tool)
            : base(tool)
        {
        }



        #region methods


        /// <summary>
        /// Draws something only for the Ticks margin style. At each end it draws a short slash
        /// through the endpoint, 0.075 view units to each side, along the diagonal between u and
        /// u.Perpendiculared().
        /// </summary>
        void drawArrow(Cursor.GdiXorDrawing gdi, IViewMapGeo viewMap, Vector2 v0, Vector2 v1, Vector2 u, MarginStyle marginStyle)
        {
            ViewMap2D viewMap2d = viewMap as ViewMap2D;

            if (viewMap2d == null)
            {
                return;
            }

            if (marginStyle == MarginStyle.Ticks)
            {
                Vector2 a1 = v0.AddedToPoint(0.25, u).AddedToPoint(0.25, u.Perpendiculared()).SubtractNormalized(v0);
                Vector3 A1 = viewMap2d.ViewManCtoWorldC(v0.AddedToPoint(0.075, a1));
                Vector3 A2 = viewMap2d.ViewManCtoWorldC(v0.AddedToPoint(0.075, a1.Inverted()));
                Point p1 = ((ViewMapGeo)viewMap2d).WCtoDC(A1);
                Point p2 = ((ViewMapGeo)viewMap2d).WCtoDC(A2);
                gdi.DrawLine(p1, p2);

                Vector2 b2 = v1.AddedToPoint(0.25, u).AddedToPoint(0.25, u.Perpendiculared()).SubtractNormalized(v1);
                A1 = viewMap2d.ViewManCtoWorldC(v1.AddedToPoint(0.075, b2));
                A2 = viewMap2d.ViewManCtoWorldC(v1.AddedToPoint(0.075, b2.Inverted()));
                p1 = ((ViewMapGeo)viewMap2d).WCtoDC(A1);
                p2 = ((ViewMapGeo)viewMap2d).WCtoDC(A2);
                gdi.DrawLine(p1, p2);
            }

        }

        /// <summary>
        /// Draws the measure line extended 0.15 view units past both ends, plus a bar 0.25 units to
        /// each side of the line at each end. It then adds the margin ticks through drawArrow.
        /// </summary>
        void drawMeasurePoints(Cursor.GdiXorDrawing gdi, IViewMapGeo viewMap, Vector3 p1, Vector3 p2, MarginStyle marginStyle)
        {
            ViewMap2D viewMap2d = viewMap as ViewMap2D;
            if (viewMap2d == null)
            {
                return;
            }

            Vector2 v1 = viewMap2d.WorldCtoViewManC(p1);
            Vector2 v2 = viewMap2d.WorldCtoViewManC(p2);

            // Unit direction from the first to the second point; every offset below is measured
            // along it or its perpendiculars.
            Vector2 u = v2.SubtractNormalized(v1);

            Vector3 A1 = viewMap2d.ViewManCtoWorldC(v1.AddedToPoint(0.15, u.Inverted()));
            Vector3 A2 = viewMap2d.ViewManCtoWorldC(v2.AddedToPoint(0.15, u));
            Point p12 = ((ViewMapGeo)viewMap2d).WCtoDC(A1);
            Point p22 = ((ViewMapGeo)viewMap2d).WCtoDC(A2);
            gdi.DrawLine(p12, p22);

            A1 = viewMap2d.ViewManCtoWorldC(v1.AddedToPoint(0.25, u.PerpendicularedRight()));
            A2 = viewMap2d.ViewManCtoWorldC(v1.AddedToPoint(0.25, u.Perpendiculared()));
            p12 = ((ViewMapGeo)viewMap2d).WCtoDC(A1);
            p22 = ((ViewMapGeo)viewMap2d).WCtoDC(A2);
            gdi.DrawLine(p12, p22);

            A1 = viewMap2d.ViewManCtoWorldC(v2.AddedToPoint(0.25, u.PerpendicularedRight()));
            A2 = viewMap2d.ViewManCtoWorldC(v2.AddedToPoint(0.25, u.Perpendiculared()));
            p12 = ((ViewMapGeo)viewMap2d).WCtoDC(A1);
            p22 = ((ViewMapGeo)viewMap2d).WCtoDC(A2);
            gdi.DrawLine(p12, p22);
            this.drawArrow(gdi, viewMap2d, v1, v2, u, marginStyle);
         
            
        }

        #endregion // methods

        #region methods overrides


        /// <summary>
        /// Draws the cursor.
        /// </summary>
        /// <param name="graphics">graphics</param>
        /// <param name="point">point</param>
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            
            // Non-2D views return before base.Draw, so they show no cursor at all from this class.
            ViewMap2D viewMap2d = viewMap as ViewMap2D;
            if (viewMap2d == null)
            {
                return;
            }
            base.Draw(graphics, viewMap, point);

            Point p = viewMap.WCtoDC(point);
            

            ToolUValueLength tool = this.Tool as ToolUValueLength;
            if (tool != null)
            {
                // Only the view the tool started in shows the measurement.
                if (viewMap.ViewMan != tool.StartViewMap.ViewMan)
                {
                    return;
                }

                using (Cursor.GdiXorDrawing gdi = new Cursor.GdiXorDrawing(graphics))
                {
                    switch (tool.Type)
                    {
                        case MeasureType.Distance:
                            {
                                // One picked point: a preview line from the start point to the
                                // mouse.
                                if (tool.Count == 1)
                                {
                                    this.drawMeasurePoints(gdi, viewMap, tool.StartPoint, point, tool.Props.MarginStyle);
                                }
                                // Two picked points: the mouse sets the offset of a dimension line
                                // parallel to them.
                                if (tool.Count == 2)
                                {
                                    Vector2 v0 = viewMap2d.WorldCtoViewManC(tool.Points[0]);
                                    Vector2 v1 = viewMap2d.WorldCtoViewManC(tool.Points[1]);
                                    Vector2 v2 = viewMap2d.WorldCtoViewManC(point);
                                    Vector2 u = v1.SubtractNormalized(v0);

                                    // move point
                                    Vector2 test2 = v2.AddedToPoint(1.0, u);

                                    Vector2 dir;
                                    // dir points toward the side of the segment the mouse is on.
                                    if (v2.OnLeftSide(v0, v1))
                                    {
                                        dir = u.Perpendiculared();
                                    }
                                    else
                                    {
                                        dir = u.PerpendicularedRight();
                                    }

                                    dir.Normalize();

                                    // new point on line
                                    Vector2 test3 = v1.AddedToPoint(1.0, dir);

                                    // The intersection is the mouse projected onto the
                                    // perpendicular through v1. For v0 = (0,0), v1 = (4,0) and the
                                    // mouse at (2,3), it is (4,3).
                                    Brivelin.CyMath.Geo2D.Intersection2.LineIntersectionResult result = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(v2, test2, v1, test3);

                                    // If the lines do not intersect, nothing is drawn or stored
                                    // for this frame.
                                    if (result.Hit)
                                    {
                                        // d is the mouse's distance from the measured line; in the
                                        // example d = 3, which gives offset ends (0,3) and (4,3).
                                        double d = v1.Subtracted(result.IntersectionPoint).Length;

                                        // v2 and test2 are reused to hold the start and end of the
                                        // offset line.
                                        v2 = v0.AddedToPoint(d, dir);

                                        // end
                                        test2 = v1.AddedToPoint(d, dir);

                                        // Each redraw overwrites slots 0 and 1, adding them only
                                        // when missing, so the tool always holds the latest offset
                                        // line.
                                        if (tool.MeasurePoints.Count > 0)
                                            tool.MeasurePoints[0] = viewMap2d.ViewManCtoWorldC(v2);
                                        else
                                            tool.MeasurePoints.Add(viewMap2d.ViewManCtoWorldC(v2));

                                        if (tool.MeasurePoints.Count > 1)
                                            tool.MeasurePoints[1] = viewMap2d.ViewManCtoWorldC(test2);
                                        else
                                            tool.MeasurePoints.Add(viewMap2d.ViewManCtoWorldC(test2));

                                        this.drawMeasurePoints(gdi, viewMap, tool.MeasurePoints[0], tool.MeasurePoints[1], tool.Props.MarginStyle);

                                    }


                                }
                                break;
                            }
                    }
                }
                 
               
            }
        }
    }
    #endregion // methods overrides
}
