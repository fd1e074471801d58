using System;
using System.Drawing;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyCore.Guides {
    /// <summary>
    /// Preview cursor for guide line placement. Depending on the guide type and how many points are
    /// already taken, it draws either an infinite line across the view or a finite segment, and it
    /// writes the resulting end points into the tool's P1 and P2.
    /// </summary>
    public class CursorGuideLine : CursorStandard {
        public CursorGuideLine(Tool tool, CursorType cursorType) : base(tool, cursorType) {
            // The cross wire stays visible during the whole placement, not only while snapping.
            cursorCrossWireAlways = true;
        }

        /// <summary>
        /// Draws a line that spans the visible client area. It only draws in the view where
        /// placement started, and only for 2D view maps whose view is a Form. The end points stored
        /// in P1 and P2 are what the tool later uses for an infinite guide.
        /// </summary>
        private void DrawInfinite(Graphics graphics, IViewMapGeo viewMap, Vector3 point, GuideLineTool tool) {
            if (viewMap != tool.StartViewMap) { return; }
            var map2D = viewMap as ViewMap2D;
            if (map2D == null) { return; }

            var cursorPoint = map2D.WCtoDC(point);

            var form = viewMap.View as System.Windows.Forms.Form;
            if (form != null) {
                var clientRect = form.ClientRectangle;
                var topLeft = map2D.DCtoWC(new Point(clientRect.Left, clientRect.Top));
                var bottomRight = map2D.DCtoWC(new Point(clientRect.Right, clientRect.Bottom));
                var topLeftDC = map2D.WCtoDC(topLeft);
                var bottomRightDC = map2D.WCtoDC(bottomRight);

                // The diagonal of the visible area in world units. Moving this far from any point
                // inside the view in both directions always reaches past the window edges. For
                // example, a 400 by 300 visible area gives an extent of 500.
                var extent = topLeft.GetDistanceTo(bottomRight);

                var type = tool.Type;
                switch (type) {

                    case GuideLineType.Vertical: {
                            var bottom = new Point(cursorPoint.X, bottomRightDC.Y);
                            var top = new Point(cursorPoint.X, topLeftDC.Y);
                            // For vertical and horizontal lines, the end points come from the
                            // window edges mapped back to world coordinates. They therefore depend
                            // on the current zoom and pan.
                            tool.P1 = map2D.DCtoWC(bottom);
                            tool.P2 = map2D.DCtoWC(top);

                            using (var drawing = new CursorStandard.GdiXorDrawing(graphics, lineWidth, lineColor)) {
                                drawing.DrawLine(bottom, top);
                            }
                            break;
                        }
                    case GuideLineType.Horizontal: {
                            var left = new Point(topLeftDC.X, cursorPoint.Y);
                            var right = new Point(bottomRightDC.X, cursorPoint.Y);
                            tool.P1 = map2D.DCtoWC(left);
                            tool.P2 = map2D.DCtoWC(right);

                            using (var drawing = new CursorStandard.GdiXorDrawing(graphics, lineWidth, lineColor)) {
                                drawing.DrawLine(left, right);
                            }
                            break;
                        }
                    case GuideLineType.UserDefined: {
                            // A free line needs a first point before its direction exists. Until
                            // then nothing is drawn.
                            if (tool.Count > 0) {
                                var Q1 = map2D.WorldCtoViewManC(tool.StartPoint);
                                var Q2 = map2D.WorldCtoViewManC(point);
                                tool.P2 = point;

                                // If the cursor sits exactly on the start point, the direction has
                                // zero length, and the result depends on SubtractNormalized.
                                Vector2 dir = Q2.SubtractNormalized(Q1);
                                Vector2 Q11 = Q1.AddedToPoint(extent, dir.Inverted());
                                Vector2 Q22 = Q2.AddedToPoint(extent, dir);
                                Point p1 = map2D.WCtoDC(map2D.ViewManCtoWorldC(Q11));
                                Point p2 = map2D.WCtoDC(map2D.ViewManCtoWorldC(Q22));

                                using (var drawing = new CursorStandard.GdiXorDrawing(graphics, lineWidth, lineColor)) {
                                    drawing.DrawLine(p1, p2);
                                }
                            }
                            break;
                        }
                    case GuideLineType.Perpendicular:
                    case GuideLineType.Angular:
                    case GuideLineType.Parallel:
                    case GuideLineType.ParallelDistance: {
                            // Before the first click, the reference line through the snapped point
                            // is shown as a thin red line along the snap direction. After the
                            // first click, the candidate line through the cursor takes over in the
                            // normal cursor style.
                            if (tool.Count == 0) {
                                var Q = map2D.WorldCtoViewManC(tool.CurrentPoint);
                                var Q1 = Q.AddedToPoint(extent, tool.SnapDirection.Inverted());
                                var Q2 = Q.AddedToPoint(extent, tool.SnapDirection);
                                tool.P1 = map2D.ViewManCtoWorldC(Q1);
                                tool.P2 = map2D.ViewManCtoWorldC(Q2);
                                var p1 = map2D.WCtoDC(tool.P1);
                                var p2 = map2D.WCtoDC(tool.P2);
                                using (var drawing = new CursorStandard.GdiXorDrawing(graphics, 1, CursorStandard.GdiXorDrawing.RGB(255, 0, 0))) {
                                    drawing.DrawLine(p1, p2);
                                }
                            }
                            if (tool.Count > 0) {
                                var Q = map2D.WorldCtoViewManC(point);
                                var Q1 = Q.AddedToPoint(extent, tool.SnapDirection.Inverted());
                                var Q2 = Q.AddedToPoint(extent, tool.SnapDirection);
                                tool.P1 = map2D.ViewManCtoWorldC(Q1);
                                tool.P2 = map2D.ViewManCtoWorldC(Q2);
                                var p1 = map2D.WCtoDC(tool.P1);
                                var p2 = map2D.WCtoDC(tool.P2);
                                using (var drawing = new CursorStandard.GdiXorDrawing(graphics, lineWidth, lineColor)) {
                                    drawing.DrawLine(p1, p2);
                                }
                            }
                            break;
                        }
                    // A central guide is the perpendicular bisector of the start point and the
                    // cursor. The connecting segment is drawn as well, so the two defining points
                    // stay visible.
                    case GuideLineType.Central: {
                            if (tool.Count > 0) {
                                var v1 = map2D.WorldCtoViewManC(tool.StartPoint);
                                var v2 = map2D.WorldCtoViewManC(point);
                                var p1 = map2D.ViewManCtoDC(v1);
                                var p2 = map2D.ViewManCtoDC(v2);

                                using (var drawing = new CursorStandard.GdiXorDrawing(graphics, lineWidth, lineColor)) {
                                    drawing.DrawLine(p1, p2);
                                }

                                var m = Vector2.MidPoint(v1, v2);

                                Vector2 d = v2.SubtractNormalized(v1);
                                // The two opposite perpendiculars from the midpoint give the
                                // bisector in both directions. P1 and P2 then become its far end
                                // points.
                                Vector2 Q1 = m.AddedToPoint(extent, d.Perpendiculared());
                                Vector2 Q2 = m.AddedToPoint(extent, d.PerpendicularedRight());
                                tool.P1 = map2D.ViewManCtoWorldC(Q1);
                                tool.P2 = map2D.ViewManCtoWorldC(Q2);
                                p1 = map2D.WCtoDC(tool.P1);
                                p2 = map2D.WCtoDC(tool.P2);

                                using (var drawing = new CursorStandard.GdiXorDrawing(graphics, lineWidth, lineColor)) {
                                    drawing.DrawLine(p1, p2);
                                }
                            }
                            break;
                        }

                }

            }
        }

        /// <summary>
        /// Draws a finite guide segment anchored at the start point. The far end is the cursor
        /// position projected onto the guide direction.
        /// </summary>
        private void DrawSegment(Graphics graphics, IViewMapGeo viewMap, Vector3 point, GuideLineTool tool) {
            if (viewMap != tool.StartViewMap) { return; }
            var map2D = viewMap as ViewMap2D;
            if (map2D == null) { return; }

            using (var drawing = new CursorStandard.GdiXorDrawing(graphics, lineWidth, lineColor)) {
                if (viewMap.View is System.Windows.Forms.Form) {
                    var type = tool.Type;
                    switch (type) {
                        case GuideLineType.Vertical: {
                                if (tool.Count > 0) {
                                    var v1 = map2D.WorldCtoViewManC(tool.StartPoint);
                                    var v2 = map2D.WorldCtoViewManC(point);
                                    var d = new Vector2(0, 1);
                                    // The sign of the direction follows the cursor, so the segment
                                    // grows toward it. For example, a start y of 5 and a cursor y
                                    // of 2 give d = (0, -1) and a length of 3.
                                    if (v2.y < v1.y) { d.y = -1; }
                                    double u = Util.Abs(v1.y - v2.y);
                                    Vector2 vv = v1.AddedToPoint(u, d);
                                    tool.P1 = map2D.ViewManCtoWorldC(v1);
                                    tool.P2 = map2D.ViewManCtoWorldC(vv);
                                    Point od1 = map2D.WCtoDC(tool.P1);
                                    Point od2 = map2D.WCtoDC(tool.P2);
                                    drawing.DrawLine(od1, od2);
                                }
                                break;
                            }
                        case GuideLineType.Horizontal: {
                                if (tool.Count > 0) {
                                    var v1 = map2D.WorldCtoViewManC(tool.StartPoint);
                                    var v2 = map2D.WorldCtoViewManC(point);
                                    var d = new Vector2(1, 0);
                                    if (v2.x < v1.x) { d.x = -1; }
                                    double u = Util.Abs(v1.x - v2.x);
                                    Vector2 vv = v1.AddedToPoint(u, d);
                                    tool.P1 = map2D.ViewManCtoWorldC(v1);
                                    tool.P2 = map2D.ViewManCtoWorldC(vv);
                                    Point od1 = map2D.WCtoDC(tool.P1);
                                    Point od2 = map2D.WCtoDC(tool.P2);
                                    drawing.DrawLine(od1, od2);
                                }
                                break;
                            }

                        case GuideLineType.Perpendicular:
                        case GuideLineType.Angular: {
                                if (tool.Count == 1) {
                                    var v1 = map2D.WorldCtoViewManC(tool.StartPoint);
                                    // Each line is defined by two points 10 units apart. The
                                    // length only needs to be nonzero. The intersection projects
                                    // the cursor onto the line through the start point along the
                                    // snap direction.
                                    Vector2 v1c = v1.AddedToPoint(10, tool.SnapDirection);
                                    var v2 = map2D.WorldCtoViewManC(point);
                                    Vector2 v2c = v2.AddedToPoint(10, tool.SnapDirection.Perpendiculared());
                                    Intersection2.LineIntersectionResult lir = Intersection2.IntersectionTwoLines(v1, v1c, v2, v2c);
                                    // Parallel lines give no hit. In that case nothing is drawn,
                                    // and P1 and P2 keep their previous values.
                                    if (lir.Hit) {
                                        tool.P1 = map2D.ViewManCtoWorldC(v1);
                                        tool.P2 = map2D.ViewManCtoWorldC(lir.IntersectionPoint);
                                        Point od1 = map2D.WCtoDC(tool.P1);
                                        Point od2 = map2D.WCtoDC(tool.P2);
                                        drawing.DrawLine(od1, od2);
                                    }
                                }
                                break;
                            }
                        case GuideLineType.Parallel:
                        case GuideLineType.ParallelDistance: {
                                // Parallel guides need a reference pick and an offset pick before
                                // the segment stage, so the count here is 2 rather than 1.
                                if (tool.Count == 2) {
                                    var v1 = map2D.WorldCtoViewManC(tool.StartPoint);
                                    Vector2 v1c = v1.AddedToPoint(10, tool.SnapDirection);
                                    var v2 = map2D.WorldCtoViewManC(point);
                                    Vector2 v2c = v2.AddedToPoint(10, tool.SnapDirection.Perpendiculared());
                                    Intersection2.LineIntersectionResult lir = Intersection2.IntersectionTwoLines(v1, v1c, v2, v2c);
                                    if (lir.Hit) {
                                        tool.P1 = map2D.ViewManCtoWorldC(v1);
                                        tool.P2 = map2D.ViewManCtoWorldC(lir.IntersectionPoint);
                                        Point od1 = map2D.WCtoDC(tool.P1);
                                        Point od2 = map2D.WCtoDC(tool.P2);
                                        drawing.DrawLine(od1, od2);
                                    }
                                }
                                break;
                            }
                        case GuideLineType.Central: {
                                if (tool.Count == 2) {
                                    var v1 = map2D.WorldCtoViewManC(tool.StartPoint);
                                    // This reads P1 as left by the previous preview pass, so the
                                    // segment depends on the earlier DrawInfinite call having
                                    // stored the bisector end point. P1 is then rewritten to the
                                    // same point.
                                    var v01 = map2D.WorldCtoViewManC(tool.P1);
                                    var d = v01.SubtractNormalized(v1);
                                    var v11_ = map2D.WorldCtoViewManC(tool.P1);
                                    Vector2 v11p = v11_.AddedToPoint(10, d.Perpendiculared());
                                    var v2_ = map2D.WorldCtoViewManC(point);
                                    Vector2 v2p = v2_.AddedToPoint(10, d);
                                    Intersection2.LineIntersectionResult lir = Intersection2.IntersectionTwoLines(v11_, v11p, v2_, v2p);
                                    if (lir.Hit) {
                                        tool.P1 = map2D.ViewManCtoWorldC(v11_);
                                        tool.P2 = map2D.ViewManCtoWorldC(lir.IntersectionPoint);
                                        Point od1 = map2D.WCtoDC(tool.P1);
                                        Point od2 = map2D.WCtoDC(tool.P2);
                                        drawing.DrawLine(od1, od2);
                                    }
                                }
                                break;
                            }
                    }
                }
            }
        }

        /// <summary>
        /// Chooses the infinite preview for circle extension, or while a type is still collecting
        /// its reference points. Once those points are in, it switches to the segment preview.
        /// </summary>
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point) {
            base.Draw(graphics, viewMap, point);

            GuideLineTool tool = Tool as GuideLineTool;
            if (tool != null) {
                // Nothing is drawn in views that belong to a different view manager than the one
                // where placement started.
                if (viewMap.ViewMan != tool.StartViewMap.ViewMan) { return; }
                if (tool.ExtensionType == ExtensionType.Circle) {
                    DrawInfinite(graphics, viewMap, point, tool);
                }
                else {
                    if (tool.Type == GuideLineType.Central) {
                        if (tool.Count == 1) {
                            DrawInfinite(graphics, viewMap, point, tool);
                            return;
                        }
                    }
                    if (tool.Type == GuideLineType.Perpendicular) {
                        if (tool.Count == 0) {
                            DrawInfinite(graphics, viewMap, point, tool);
                            return;
                        }
                    }
                    if (tool.Type == GuideLineType.Parallel) {
                        // Parallel types stay infinite for the first two clicks: the reference
                        // line, then the offset position.
                        if (tool.Count <= 1) {
                            DrawInfinite(graphics, viewMap, point, tool);
                            return;
                        }
                    }
                    if (tool.Type == GuideLineType.ParallelDistance) {
                        if (tool.Count <= 1) {
                            DrawInfinite(graphics, viewMap, point, tool);
                            return;
                        }
                    }
                    if (tool.Type == GuideLineType.Angular) {
                        if (tool.Count == 0) {
                            DrawInfinite(graphics, viewMap, point, tool);
                            return;
                        }
                    }
                    DrawSegment(graphics, viewMap, point, tool);
                }
            }
        }
    }
}
