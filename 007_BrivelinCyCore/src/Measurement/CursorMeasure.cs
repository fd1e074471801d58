/*
 * Draws a rubber-band preview of a 2D measurement while the cursor moves, for the MeasureTool that
 * owns this cursor. Draw reads the tool's type and progress (Count, Steps, Points, MeasurePoints)
 * and computes the preview geometry in ViewMan coordinates, converting through world coordinates
 * to device pixels. It also writes offset points back into the tool (MeasurePoints, P1, P2), so
 * drawing updates the tool's state as well as the screen. DrawHorzTrace and DrawMarksPoint draw a
 * dimension line with end ticks and marks, and DrawVertTrace draws the height variant. All drawing
 * goes through one GdiXorDrawing wrapping the supplied Graphics.
 */
using System;

using System.Drawing;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Measurement
{
    public class CursorMeasure : Cursor
    {
        public CursorMeasure(Tool tool) : base(tool)
        {
            
        }

        /// <summary>
        /// Only the Circle margin style draws anything. For each endpoint, hc lies 0.25 along
        /// margin2 and 0.25 along its counterclockwise perpendicular, so vm is the 45-degree
        /// diagonal between them. A stroke of total length 0.15 (±0.075 along that diagonal, in
        /// ViewMan units) is centred on the endpoint. For example, with margin2 = (1,0) the stroke
        /// runs along (1,1)/√2.
        /// </summary>
        void DrawMarksPoint(GdiXorDrawing gdi, IViewMapGeo viewMap, Vector2 vectorPoint, Vector2 vectorPoint2, Vector2 margin2, MarginStyle margintyle)
        {
            ViewMap2D viewMap2D = viewMap as ViewMap2D;
            if (viewMap2D == null) return;

            if (margintyle == MarginStyle.Circle)
            {
                Vector2 hc = vectorPoint.AddedToPoint(0.25, margin2).AddedToPoint(0.25, margin2.Perpendiculared());

                Vector2 vm = hc.SubtractNormalized(vectorPoint);

                Vector3 v1 = viewMap2D.ViewManCtoWorldC(vectorPoint.AddedToPoint(0.075, vm));
                Vector3 v2 = viewMap2D.ViewManCtoWorldC(vectorPoint.AddedToPoint(0.075, vm.Inverted()));
                Point p1 = viewMap2D.WCtoDC(v1);
                Point p2 = viewMap2D.WCtoDC(v2);
                gdi.DrawLine(p1, p2);

                Vector2 hcb = vectorPoint2.AddedToPoint(0.25, margin2).AddedToPoint(0.25, margin2.Perpendiculared());
                Vector2 vmn = hcb.SubtractNormalized(vectorPoint2);

                v1 = viewMap2D.ViewManCtoWorldC(vectorPoint2.AddedToPoint(0.075, vmn));
                v2 = viewMap2D.ViewManCtoWorldC(vectorPoint2.AddedToPoint(0.075, vmn.Inverted()));
                p1 = viewMap2D.WCtoDC(v1);
                p2 = viewMap2D.WCtoDC(v2);
                gdi.DrawLine(p1, p2);
            }
        }
        /// <summary>
        /// Draws a dimension line between two world points. It converts both points to ViewMan
        /// coordinates, extends the segment 0.15 past each end along its direction, and draws a
        /// tick at each end reaching 0.25 to either side of the line. DrawMarksPoint then adds the
        /// style-specific marks, reusing the unit direction v3 as the margin vector.
        /// </summary>
        void DrawHorzTrace(GdiXorDrawing gdi, IViewMapGeo viewMap, Vector3 v1, Vector3 v2, MarginStyle margintyle)
        {
            ViewMap2D viewMap2D = viewMap as ViewMap2D;
            if (viewMap2D == null) return;

            Vector2 v21 = viewMap2D.WorldCtoViewManC(v1);
            Vector2 v22 = viewMap2D.WorldCtoViewManC(v2);
            Vector2 v3 = v22.SubtractNormalized(v21);
            Vector3 vm1 = viewMap2D.ViewManCtoWorldC(v21.AddedToPoint(0.15, v3.Inverted()));
            Vector3 vm2 = viewMap2D.ViewManCtoWorldC(v22.AddedToPoint(0.15, v3));
            Point p1 = viewMap2D.WCtoDC(vm1);
            Point p2 = viewMap2D.WCtoDC(vm2);
            gdi.DrawLine(p1, p2);

            vm1 = viewMap2D.ViewManCtoWorldC(v21.AddedToPoint(0.25, v3.PerpendicularedRight()));
            vm2 = viewMap2D.ViewManCtoWorldC(v21.AddedToPoint(0.25, v3.Perpendiculared()));
            p1 = viewMap2D.WCtoDC(vm1);
            p2 = viewMap2D.WCtoDC(vm2);
            gdi.DrawLine(p1, p2);

            vm1 = viewMap2D.ViewManCtoWorldC(v22.AddedToPoint(0.25, v3.PerpendicularedRight()));
            vm2 = viewMap2D.ViewManCtoWorldC(v22.AddedToPoint(0.25, v3.Perpendiculared()));
            p1 = viewMap2D.WCtoDC(vm1);
            p2 = viewMap2D.WCtoDC(vm2);
            gdi.DrawLine(p1, p2);

            DrawMarksPoint(gdi, viewMap, v21, v22, v3, margintyle);
        }
        /// <summary>
        /// Draws a height mark. The base line runs from v1 to v2's x at v1's height, because v22.y
        /// is overwritten with v21.y. A triangle is drawn with one corner at v22 and its far side
        /// 0.3 away on the side where the trace point lies, 0.15 to each side.
        /// </summary>
        void DrawVertTrace(GdiXorDrawing gdi, IViewMapGeo viewMap, Vector3 v1, Vector3 v2, Vector3 trace)
        {
            ViewMap2D viewMap2D = viewMap as ViewMap2D;
            if (viewMap2D == null) return;

            ViewMan2D viewMan = viewMap2D.ViewMan2D;
           
            // Trace line on the same side than vertical line
            Vector2 v21 = viewMap2D.WorldCtoViewManC(v1);
            Vector2 v22 = viewMap2D.WorldCtoViewManC(v2);
            v22.y = v21.y;
            Vector2 vector1 = v22.SubtractNormalized(v21);
            // Is Trace on the left side of the vertical left
            Vector2 v23 = viewMap2D.WorldCtoViewManC(trace);
            
            Line2 straightLine = new Line2(v21, v22);
            // The triangle turns toward whichever side of the horizontal base line the trace point
            // is on. Draw passes the cursor here, so it flips between above and below as the
            // cursor crosses v1's height.
            if (v23.OnLeftSide(v21, v22))
            {
                vector1 = vector1.Perpendiculared(); // Rotate 90 deg. Counter clockWise
            }
            else
            {
                vector1 = vector1.PerpendicularedRight(); // Rotate 90 deg. ClockWise
            }

            Vector2 vp = v22.AddedToPoint(0.3, vector1);
            Vector2 vp1 = vp.AddedToPoint(0.15, vector1.Perpendiculared());
            Vector2 vp2 = vp.AddedToPoint(0.15, vector1.PerpendicularedRight());
            
            Point p21 = viewMap2D.ViewManCtoDC(v21);
            Point p22 = viewMap2D.ViewManCtoDC(v22);
            Point p1 = viewMap2D.ViewManCtoDC(vp1);
            Point p2 = viewMap2D.ViewManCtoDC(vp2);

            gdi.DrawLine(p22, p1);
            gdi.DrawLine(p1, p2);
            gdi.DrawLine(p2, p22);

            // When v1 and v2 map to nearly the same ViewMan point, only the triangle is drawn and
            // the base line is skipped.
            if (!v21.NearEqual(v22)) gdi.DrawLine(p21, p22);
        }
        // Virtual
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        { 
            // Works only in 2D views. It returns before base.Draw when the map is not a ViewMap2D,
            // so the base cursor is not drawn either.
            ViewMap2D viewMap2D = viewMap as ViewMap2D;
            if (viewMap2D == null) return;

            base.Draw(graphics, viewMap, point);

            Point pCursor = viewMap.WCtoDC(point);
            MeasureTool mt = Tool as MeasureTool;
            if (mt != null)
            {
                // A preview is drawn only in the same view in which the measurement was started.
                if (viewMap.ViewMan != mt.StartViewMap.ViewMan) return;  
                
                using (GdiXorDrawing gdi = new GdiXorDrawing(graphics))
                {
                    switch (mt.Type)
                    {
                        case MeasureType.Single:
                        case MeasureType.MultiAuto:
                        case MeasureType.CumulativeAuto:
                            // Count 1 means only the start point is fixed, so the preview is a
                            // plain dimension line from the start point to the cursor.
                            if (mt.Count == 1)
                            {
                                DrawHorzTrace(gdi, viewMap, mt.StartPoint, point, mt.Props.MarginStyle);
                            }
                            // With two points fixed, the cursor sets how far the dimension line
                            // sits from the measured segment. The line through the cursor parallel
                            // to v0→v1 is intersected with the perpendicular through v1, and the
                            // distance from v1 to that hit is the offset dx. Example: v0=(0,0),
                            // v1=(4,0), cursor (2,3), vector2=(0,1). The lines y=3 and x=4 meet at
                            // (4,3), so dx=3 and the trace runs (0,3)→(4,3).
                            if (mt.Count == 2)
                            {
                                Vector2 v0 = viewMap2D.WorldCtoViewManC(mt.Points[0]);
                                Vector2 v1 = viewMap2D.WorldCtoViewManC(mt.Points[1]);
                                Vector2 v2 = viewMap2D.WorldCtoViewManC(point);

                                Vector2 vector1 = v1.SubtractNormalized(v0);
                                Vector2 vEnd = v2.AddedToPoint(1.0, vector1);

                                Vector2 vector2;
                                if (v2.OnLeftSide(v0, v1))
                                {
                                    vector2 = vector1.Perpendiculared(); // Rotate 90 deg. Counter clockWise
                                }
                                else
                                {
                                    vector2 = vector1.PerpendicularedRight(); // Rotate 90 deg. ClockWise
                                }
                                vector2.Normalize();
                                Vector2 v3 = v1.AddedToPoint(1.0, vector2);
                                Intersection2.LineIntersectionResult r1 = Intersection2.IntersectionTwoLines(v2, vEnd, v1, v3);

                                if (r1.Hit)
                                {
                                    double dx = v1.Subtracted(r1.IntersectionPoint).Length;
                                    v2 = v0.AddedToPoint(dx, vector2);
                                    vEnd = v1.AddedToPoint(dx, vector2);

                                    // MeasurePoints[0] and [1] are overwritten if present,
                                    // otherwise appended, so repeated redraws keep two entries
                                    // instead of growing the list.
                                    if (mt.MeasurePoints.Count>0)
                                        mt.MeasurePoints[0] = viewMap2D.ViewManCtoWorldC(v2);
                                    else
                                        mt.MeasurePoints.Add(viewMap2D.ViewManCtoWorldC(v2));
                                    if (mt.MeasurePoints.Count > 1)
                                        mt.MeasurePoints[1] = viewMap2D.ViewManCtoWorldC(vEnd);
                                    else
                                        mt.MeasurePoints.Add(viewMap2D.ViewManCtoWorldC(vEnd));
                                    DrawHorzTrace(gdi, viewMap, mt.MeasurePoints[0], mt.MeasurePoints[1], mt.Props.MarginStyle);
                                }
                            }
                            break;
                        case MeasureType.MultiNPoints:
                        case MeasureType.CumulativeNPoints:
                            // While the whole polyline is being placed, every point in Points is
                            // shifted by the same dx perpendicular to the first→last direction.
                            // MeasurePoints is assigned by index, so it must already hold at least
                            // Points.Count entries.
                            if (mt.LineMoving)
                            {
                                Vector2 v0 = viewMap2D.WorldCtoViewManC(mt.Points[0]);
                                Vector2 ve = viewMap2D.WorldCtoViewManC(mt.Points[mt.Points.Count - 1]);
                                Vector2 v2 = viewMap2D.WorldCtoViewManC(point);

                                Vector2 vector1 = ve.SubtractNormalized(v0);
                                Vector2 v3 = v2.AddedToPoint(1.0, vector1);

                                Vector2 vector2;
                                if (v2.OnLeftSide(v0, ve))
                                {
                                    vector2 = vector1.Perpendiculared(); // Rotate 90 deg. Counter clockWise
                                }
                                else
                                {
                                    vector2 = vector1.PerpendicularedRight(); // Rotate 90 deg. ClockWise
                                }
                                vector2.Normalize();
                                Vector2 v4 = ve.AddedToPoint(1.0, vector2);
                                Intersection2.LineIntersectionResult r1 = Intersection2.IntersectionTwoLines(v2, v3, ve, v4);

                                if (r1.Hit)
                                {
                                    double dx = ve.Subtracted(r1.IntersectionPoint).Length;
                                    for (int i = 0; i < mt.Points.Count; i++)
                                    {
                                        Vector2 v5 = viewMap2D.WorldCtoViewManC(mt.Points[i]).AddedToPoint(dx, vector2);
                                        mt.MeasurePoints[i] = viewMap2D.ViewManCtoWorldC(v5);
                                    }
                                    for (int i = 0; i < mt.MeasurePoints.Count - 1; i++)
                                    {
                                        DrawHorzTrace(gdi, viewMap, mt.MeasurePoints[i], mt.MeasurePoints[i + 1], mt.Props.MarginStyle);
                                    }
                                }
                                return;
                            }
                            // Once all steps are done, no preview is drawn.
                            if (mt.Steps == mt.NSteps)
                            {
                                return;
                            }
                            // Project cursor position to the measure cursor
                            mt.P2 = point;
                            // Before the last step, the fixed segments are redrawn and the cursor
                            // is projected onto the line through the first two measure points. The
                            // foot of that projection becomes P2, and a trace is drawn to it from
                            // the last measure point. If the lines do not intersect, P2 stays at
                            // the raw cursor position set just above.
                            if (mt.Steps < mt.NSteps - 1)
                            {
                                // With a single measure point there is no direction to project
                                // onto yet, so the trace goes straight to the cursor and the case
                                // ends at the following break.
                                if (mt.MeasurePoints.Count == 1)
                                {
                                    DrawHorzTrace(gdi, viewMap, mt.MeasurePoints[0], point, mt.Props.MarginStyle);
                                }
                                if (mt.MeasurePoints.Count < 2) break;
                                for (int i = 0; i < mt.MeasurePoints.Count - 1; i++)
                                {
                                    DrawHorzTrace(gdi, viewMap, mt.MeasurePoints[i], mt.MeasurePoints[i + 1], mt.Props.MarginStyle);
                                }

                                Vector2 v0 = viewMap2D.WorldCtoViewManC(mt.MeasurePoints[0]);
                                Vector2 v1 = viewMap2D.WorldCtoViewManC(mt.MeasurePoints[1]);
                                Vector2 v2 = viewMap2D.WorldCtoViewManC(point);

                                Vector2 vector1 = v1.SubtractNormalized(v0);

                                Vector2 vector2;
                                if (v2.OnLeftSide(v0, v1))
                                {
                                    vector2 = vector1.Perpendiculared(); // Rotate 90 deg. Counter clockWise
                                }
                                else
                                {
                                    vector2 = vector1.PerpendicularedRight(); // Rotate 90 deg. ClockWise
                                }
                                double nn = vector2.Normalize();
                                Vector2 v3 = v2.AddedToPoint(1.0, vector2);
                                Intersection2.LineIntersectionResult r1 = Intersection2.IntersectionTwoLines(v0, v1, v2, v3);

                                if (r1.Hit)
                                {
                                    mt.P2 = viewMap2D.ViewManCtoWorldC(r1.IntersectionPoint);
                                    DrawHorzTrace(gdi, viewMap, mt.MeasurePoints[mt.MeasurePoints.Count - 1], mt.P2, mt.Props.MarginStyle);
                                }
                              
                                return;
                            }
                            // On the last step the whole line is offset, as in the two-point case.
                            // These Vector2 values are built through WorldCtoViewManC and ViewManCtoWorldC as above.
                            Vector2 v02 = viewMap2D.WorldCtoViewManC(mt.MeasurePoints[0]);
                            // This branch is reached whenever Steps is neither NSteps nor below
                            // NSteps - 1. The offset dx is found as in the two-point case, but
                            // only the first and last measure points are shifted. They are stored
                            // as P1 and P2. If the intersection misses, nothing is drawn and the
                            // case breaks.
                            Vector2 ve2 = viewMap2D.WorldCtoViewManC(mt.MeasurePoints[mt.MeasurePoints.Count - 1]);
                            Vector2 v22 = viewMap2D.WorldCtoViewManC(point);

                            Vector2 vector12 = ve2.SubtractNormalized(v02);
                            Vector2 v32 = v22.AddedToPoint(1.0, vector12);

                            Vector2 vector22;
                            if (v22.OnLeftSide(v02, ve2))
                            {
                                vector22 = vector12.Perpendiculared(); // Rotate 90 deg. Counter clockWise
                            }
                            else
                            {
                                vector22 = vector12.PerpendicularedRight(); // Rotate 90 deg. ClockWise
                            }
                            double nn1 = vector22.Normalize();

                            Vector2 v42 = ve2.AddedToPoint(1.0, vector22);
                            Intersection2.LineIntersectionResult r12 = Intersection2.IntersectionTwoLines(v22, v32, ve2, v42);

                            if (r12.Hit)
                            {
                                double dx = ve2.Subtracted(r12.IntersectionPoint).Length;
                                v22 = v02.AddedToPoint(dx, vector22);
                                v32 = ve2.AddedToPoint(dx, vector22);

                                mt.P1 = viewMap2D.ViewManCtoWorldC(v22);
                                mt.P2 = viewMap2D.ViewManCtoWorldC(v32);
                                viewMap.WCtoDC(mt.P1);
                                Point ss = viewMap.WCtoDC(mt.P2);

                                DrawHorzTrace(gdi, viewMap, mt.P1, mt.P2, mt.Props.MarginStyle);

                                return;
                            }
                            break;
                        case MeasureType.Height1:
                        case MeasureType.Height2:
                            // The height preview appears only after the first point is fixed. The
                            // cursor serves both as the second point and as the side reference for
                            // DrawVertTrace.
                            if (mt.Count == 1)
                            {
                                Vector3 v = new Vector3(point);
                                DrawVertTrace(gdi, viewMap, mt.StartPoint, v, point);
                            }
                            break;
                    }
                }
            }
        }
    }
}
