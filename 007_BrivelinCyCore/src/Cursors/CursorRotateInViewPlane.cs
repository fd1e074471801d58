#region USING_DIRECTIVES

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;

#endregion // USING_DIRECTIVES


namespace Brivelin.CyCore.Cursors
{
    #region CLASS CursorRotateInViewPlane

    /// <summary>
    /// 2D-only rotation cursor; rotation is always about the view normal (0,0,1) in view-manager
    /// coordinates.
    /// </summary>
    public class CursorRotateInViewPlane : CursorStandard
    {
        public CursorRotateInViewPlane(Tool tool)
            : base(tool, CursorStandard.CursorType.None)
        {
        }

        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            if (graphics == null || viewMap == null || point == null)
                return;

            // Only the view where the tool started is drawn, since the start point and base axis
            // belong to that view.
            if (viewMap != tool.StartViewMap)
                return;

            using (GdiXorDrawing xdraw = new GdiXorDrawing(graphics, lineWidth, lineColor))
            {
                Point lp = viewMap.WCtoDC(point);
                ViewMap2D viewMap2D = viewMap as ViewMap2D;
                if (viewMap2D == null)
                    return;

                ViewMan2D viewMan2D = viewMap2D.ViewMan2D;
                if (viewMan2D == null)
                    return;

                ToolRotateInViewPlane tool = this.tool as ToolRotateInViewPlane;
                if (tool != null)
                {
                    switch (tool.State)
                    {
                        default:
                            if (tool.StartPoint2D == null)
                                return;

                            // The 2D start point is lifted to 3D only to build the rotation matrix
                            // about it.
                            Vector3 baseRefPoint = new Vector3(tool.StartPoint2D);
                            double angle = tool.CalculateAngle(point);
                            Matrix4 matrix = new Matrix4();
                            matrix.InitAxisRotated(new Vector3(0, 0, 1), -angle);
                            matrix.PreTranslate(baseRefPoint.Inverted());
                            matrix.PostTranslate(baseRefPoint);

                            // Create all baseObject edges, otherwise cursor drawing lag
                            if (lineList.Count == 0)
                            {
                                IIBaseObjectEnumerator en = tool.TransformableObjects.GetEnumerator();
                                while (en.MoveNext())
                                {
                                    Poly2 poly = en.Current.GetPoly2D(viewMan2D);

                                    for (int i = 0; i < poly.PointCount; i++)
                                    {
                                        int inext = i + 1;
                                        // Closes the polygon by joining the last point back to the
                                        // first.
                                        if (inext >= poly.PointCount)
                                            inext = 0;
                                        Vector2 c0 = poly.Points[i];
                                        Vector2 c1 = poly.Points[inext];
                                        int n1 = lineList.Add(new Line2(c0.x, c0.y, c1.x, c1.y));
                                    }
                                }
                            }

                            LinePixList linePixList = new LinePixList();

                            ILine2Enumerator linesEnumerator = lineList.GetEnumerator();
                            while (linesEnumerator.MoveNext())
                            {
                                // Transform the points
                                Line2 line = linesEnumerator.Current;
                                Vector2 v1 = new Vector2(line.p1);
                                Vector2 v2 = new Vector2(line.p2);
                                v1.Transform(matrix);
                                v2.Transform(matrix);

                                // Get the pix
                                Point pix1 = viewMap2D.ViewManCtoDC(v1);
                                Point pix2 = viewMap2D.ViewManCtoDC(v2);
                                LinePix linePix = new LinePix(pix1.X, pix1.Y, pix2.X, pix2.Y);

                                // Draw this only if the equal linePix is not already contained
                                bool equals = false;
                                ILinePixEnumerator ptsEnumerator = linePixList.GetEnumerator();
                                while (ptsEnumerator.MoveNext())
                                {
                                    equals = ptsEnumerator.Current.Equals(linePix);
                                    if (equals)
                                        break;
                                }
                                if (!equals)
                                    linePixList.Add(linePix);
                            }

                            // Draw all objects
                            ILinePixEnumerator linePixEnum = linePixList.GetEnumerator();
                            while (linePixEnum.MoveNext())
                            {
                                LinePix linePix = linePixEnum.Current;
                                xdraw.DrawLine(linePix.p1, linePix.p2);
                            }

                            // Draw cursor cross wire
                            Point p11 = new Point(lp.X, lp.Y - 10);
                            Point p21 = new Point(lp.X, lp.Y + 10);
                            xdraw.DrawLine(p11, p21);

                            p11.X = lp.X - 10;
                            p11.Y = lp.Y;
                            p21.X = lp.X + 10;
                            p21.Y = lp.Y;
                            xdraw.DrawLine(p11, p21);

                            // Draw arc
                            Vector2 v11 = new Vector2(tool.StartPoint2D);
                            // The cursor is converted into view-manager coordinates so the radius
                            // is measured in the same space as the start point.
                            Vector2 v21 = viewMap2D.WorldCtoViewManC(point);
                            Point rp = viewMap2D.ViewManCtoDC(tool.StartPoint2D);
                            xdraw.DrawLine(rp, lp);

                            double cradius = v11.GetDistanceTo(v21);
                            Point startPoint = viewMap2D.ViewManCtoDC(v11 + tool.BaseAxis2D * cradius);
                            xdraw.DrawLine(startPoint, rp);

                            // The arc radius is 75% of the cursor distance, e.g. 15 units for a
                            // 20-unit distance.
                            Circle2 o1 = new Circle2(v11, cradius * 0.75);
                            Vector2 v12, v22;
                            o1.GetCorners(out v12, out v22);
                            Point cp1 = viewMap2D.ViewManCtoDC(v12);
                            Point cp2 = viewMap2D.ViewManCtoDC(v22);
                            Point tp1 = startPoint;
                            Point tp2 = lp;

                            // Draw the arc representing the angle being drawn.
                            xdraw.DrawArc(cp1, cp2, tp2, tp1);
                            break;
                        case ToolRotateInViewPlane.RotateInViewPlaneState.SelectingCenterOfRotation:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Intentionally empty; this cursor has no 3D representation.
        /// </summary>
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
        }

        // ***************************************************************************************
        // Member variables
        // ***************************************************************************************
        #region MEMBER_VARIABLES
        Line2List lineList = new Line2List();
        #endregion // MEMBER_VARIABLES
    }
    #endregion // CLASS CursorRotateInViewPlane
}
