/*
 * Extends the standard cursor for a tool that builds a point where two lines intersect. In the
 * tool's current view, it stretches the current snap line in red and the first chosen intersection
 * line in green across the window; both lines are taken in view-manager coordinates. Once an
 * intersection point is set and the tool holds at least one point, the parent tool's cursor is
 * drawn at that point instead of at the pointer. Draw3D and Clear3D forward to the parent under
 * that same condition.
 */
#region USING_DIRECTIVES

using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Tools.PointConstruction;

#endregion // USING_DIRECTIVES


namespace Brivelin.CyCore.Cursors.PointConstruction
{
    #region CLASS CursorIntersectionPoint

    public class CursorIntersectionPoint : CursorStandard
    {
        public CursorIntersectionPoint(Tool tool, CursorType cursorType)
            : base(tool, cursorType)
        {
            cursorCrossWireAlways = true;
        }

        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw(graphics, viewMap, point);

            // Nothing is added unless one of the lines is set and this is the tool's current view.
            // A view that is not a ViewMap2D with a view form also stops here.
            if (snapLine != null || firstIntersectionLine != null)
            {
                if (viewMap == tool.CurrentViewMap)
                {
                    ViewMap2D viewMap2D = viewMap as ViewMap2D;
                    if (viewMap2D == null || viewMap2D.ViewForm == null)
                        return;
                    // The half-length is the client-area diagonal in view-manager units, so each
                    // line, stretched both ways from its first point, spans the window whenever
                    // that point lies inside it.
                    System.Drawing.Rectangle clientRect = viewMap2D.ViewForm.ClientRectangle;
                    Vector2 viewTopLeft = viewMap2D.DCtoViewManC(new Point(clientRect.Left, clientRect.Top));
                    Vector2 viewBottomRight = viewMap2D.DCtoViewManC(new Point(clientRect.Right, clientRect.Bottom));
                    double maxDistance = viewTopLeft.GetDistanceTo(viewBottomRight);

                    if (snapLine != null)
                    {
                        Vector2 v1 = new Vector2(snapLine.p1);
                        Vector2 v2 = new Vector2(snapLine.p2);
                        // The two points give only the direction; the drawn ends lie maxDistance
                        // from p1 on either side.
                        Vector2 dirVec = v2.SubtractNormalized(v1);
                        Vector2 p1 = v1.AddedToPoint(maxDistance, dirVec);
                        Vector2 p2 = v1.AddedToPoint(maxDistance, dirVec.Inverted());
                        Point m1 = viewMap2D.ViewManCtoDC(p1);
                        Point m2 = viewMap2D.ViewManCtoDC(p2);

                        using (GdiXorDrawing xdraw = new GdiXorDrawing(graphics, 1, GdiXorDrawing.RGB(255, 0, 0)))
                        {
                            xdraw.DrawLine(m1, m2);
                        }
                    }

                    if (firstIntersectionLine != null)
                    {
                        // The first intersection line is also used directly in view-manager
                        // coordinates and drawn the same way in green.
                        Vector2 v1 = new Vector2(firstIntersectionLine.p1);
                        Vector2 v2 = new Vector2(firstIntersectionLine.p2);
                        Vector2 dirVec = v2.SubtractNormalized(v1);
                        Vector2 p1 = v1.AddedToPoint(maxDistance, dirVec);
                        Vector2 p2 = v1.AddedToPoint(maxDistance, dirVec.Inverted());
                        Point m1 = viewMap2D.ViewManCtoDC(p1);
                        Point m2 = viewMap2D.ViewManCtoDC(p2);

                        using (GdiXorDrawing xdraw = new GdiXorDrawing(graphics, 1, GdiXorDrawing.RGB(0, 255, 0)))
                        {
                            xdraw.DrawLine(m1, m2);
                        }
                    }

                    // The parent cursor gets the intersection point in place of the pointer. Here
                    // this happens only when one of the lines is set, whereas Draw3D needs only
                    // the intersection point and the tool's count.
                    if (IntersectionPoint != null)
                    {
                        ToolIntersectionPoint tool = this.tool as ToolIntersectionPoint;
                        if (tool != null)
                        {
                            if (tool.Count > 0)
                                tool.ParentTool.Cursor.Draw(graphics, viewMap, IntersectionPoint);
                        }
                    }
                }
            }
        }

        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw3D(viewMap, point);

            // Shows the parent's 3D preview at the intersection point once that point is set and
            // the tool has collected a point.
            if (IntersectionPoint != null)
            {
                ToolIntersectionPoint tool = this.tool as ToolIntersectionPoint;
                if (tool != null)
                {
                    if (tool.Count > 0)
                        tool.ParentTool.Cursor.Draw3D(viewMap, IntersectionPoint);
                }
            }
        }

        public override void Clear3D(IViewMapGeo viewMap)
        {
            base.Clear3D(viewMap);

            // Uses the same condition as Draw3D, so the parent's 3D preview is cleared here only
            // if this runs before IntersectionPoint is set back to null.
            if (IntersectionPoint != null)
            {
                ToolIntersectionPoint tool = this.tool as ToolIntersectionPoint;
                if (tool != null)
                {
                    if (tool.Count > 0)
                        tool.ParentTool.Cursor.Clear3D(viewMap);
                }
            }
        }

        public Line2 CurrentSnapLine
        {
            get
            {
                return snapLine;
            }
            set
            {
                snapLine = value;
            }
        }

        /// <summary>
        /// Set from outside; null hides the green line.
        /// </summary>
        public Line2 FirstIntersectionLine
        {
            get
            {
                return firstIntersectionLine;
            }
            set
            {
                firstIntersectionLine = value;
            }
        }

        /// <summary>
        /// Set from outside; null stops the forwarding to the parent cursor in Draw, Draw3D and
        /// Clear3D.
        /// </summary>
        public Vector3 IntersectionPoint
        {
            get
            {
                return intersectionPoint;
            }
            set
            {
                intersectionPoint = value;
            }
        }

        // ***************************************************************************************
        // Member variables
        // ***************************************************************************************
        #region MEMBER_VARIABLES
        Line2 snapLine;
        Line2 firstIntersectionLine;
        Vector3 intersectionPoint;
        #endregion // MEMBER_VARIABLES
    }
    #endregion // CLASS CursorIntersectionPoint
}
