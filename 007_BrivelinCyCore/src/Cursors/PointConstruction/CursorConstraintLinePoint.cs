/*
 * Extends the standard cursor for a tool that constrains a point to a line. After the base
 * drawing, it stretches up to two lines across the view in which the tool started: the current
 * snap line in red and the tool's constraint line in green. Once a constraint line exists, 2D
 * drawing, 3D drawing and 3D clearing are also passed to the cursor of the tool's parent tool, so
 * the parent's preview follows the same pointer.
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
    #region CLASS CursorConstraintLinePoint

    public class CursorConstraintLinePoint : CursorStandard
    {
        /// <summary>
        /// Turns the cross wire on for the rubber-line, rubber-arrow and rectangle types drawn by
        /// the base.
        /// </summary>
        public CursorConstraintLinePoint(Tool tool, CursorType cursorType)
            : base(tool, cursorType)
        {      
            cursorCrossWireAlways = true;
        }

        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw(graphics, viewMap, point);

            ToolConstraintLinePoint tool = Tool as ToolConstraintLinePoint;
            if (tool == null)
                return;

            // Nothing is added when neither line is set, or when the view is not a ViewMap2D with
            // a view form.
            if (snapLine != null || tool.ConstraintLine != null)
            {
                ViewMap2D viewMap2D = viewMap as ViewMap2D;
                if (viewMap2D == null || viewMap2D.ViewForm == null)
                    return;
                // The half-length of each drawn line is the client-area diagonal in view-manager
                // units. Stretching that far both ways from a point inside the view reaches past
                // every window edge; an 800 by 600 pixel area at one unit per pixel gives 1000.
                System.Drawing.Rectangle clientRect = viewMap2D.ViewForm.ClientRectangle;
                Vector2 viewTopLeft = viewMap2D.DCtoViewManC(new Point(clientRect.Left, clientRect.Top));
                Vector2 viewBottomRight = viewMap2D.DCtoViewManC(new Point(clientRect.Right, clientRect.Bottom));
                double maxDistance = viewTopLeft.GetDistanceTo(viewBottomRight);

                if (snapLine != null)
                {
                    if (viewMap == tool.StartViewMap)
                    {
                        // The snap line is already in view-manager coordinates and is used as it
                        // is; its two points give only the direction.
                        Vector2 v1 = new Vector2(snapLine.p1);
                        Vector2 v2 = new Vector2(snapLine.p2);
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
                }

                if (tool.ConstraintLine != null)
                {
                    if (viewMap == tool.StartViewMap)
                    {
                        // The constraint line is held in world coordinates, so both points are
                        // converted into view-manager coordinates before the direction is taken.
                        Vector2 v1 = viewMap2D.WorldCtoViewManC(tool.ConstraintLine.p1);
                        Vector2 dirVec = viewMap2D.WorldCtoViewManC(tool.ConstraintLine.p2).SubtractNormalized(v1);
                        Vector2 p1 = v1.AddedToPoint(maxDistance, dirVec);
                        Vector2 p2 = v1.AddedToPoint(maxDistance, dirVec.Inverted());
                        Point m1 = viewMap2D.ViewManCtoDC(p1);
                        Point m2 = viewMap2D.ViewManCtoDC(p2);

                        using (GdiXorDrawing xdraw = new GdiXorDrawing(graphics, 1, GdiXorDrawing.RGB(0, 255, 0)))
                        {
                            xdraw.DrawLine(m1, m2);
                        }
                    }

                    // Receives the same pointer position. This runs in any 2D view with a form,
                    // not only in the start view.
                    tool.ParentTool.Cursor.Draw(graphics, viewMap, point);
                }
            }
        }

        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
            // Forwards to the parent tool's cursor under the same condition as Draw, so the
            // parent's 3D preview is shown, and in Clear3D removed, together with this one.
            base.Draw3D(viewMap, point);

            ToolConstraintLinePoint tool = Tool as ToolConstraintLinePoint;
            if (tool != null)
            {
                if (tool.ConstraintLine != null)
                {
                    tool.ParentTool.Cursor.Draw3D(viewMap, point);
                }
            }
        }

        public override void Clear3D(IViewMapGeo viewMap)
        {
            base.Clear3D(viewMap);

            ToolConstraintLinePoint tool = Tool as ToolConstraintLinePoint;
            if (tool != null)
            {
                if (tool.ConstraintLine != null)
                {
                    tool.ParentTool.Cursor.Clear3D(viewMap);
                }
            }
        }

        /// <summary>
        /// Set from outside; null removes the red line from the next Draw.
        /// </summary>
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

        // ***************************************************************************************
        // Member variables
        // ***************************************************************************************
        #region MEMBER_VARIABLES
        Line2 snapLine;
        #endregion // MEMBER_VARIABLES
    }
    #endregion // CLASS CursorConstraintLinePoint
}
