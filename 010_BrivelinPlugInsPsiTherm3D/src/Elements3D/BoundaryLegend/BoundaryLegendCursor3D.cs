using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.BoundaryLegend
{
    /// <summary>
    /// Cursor showing the outline of the boundary legend.
    /// </summary>
    public class BoundaryLegendCursor3D : Cursor
    {
        /// <summary>
        /// Initializes a new instance of the BoundaryLegendCursor3D class.
        /// </summary>
        public BoundaryLegendCursor3D(Tool tool)
            : base(tool)
        {
            
        }

        /// <summary>
        /// Draws the cursor to the specified graphics.
        /// </summary>
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            // draw the cursor to the Graphics view
            if (!(viewMap is ViewMap2D)) return;

            // The device-space point is computed but not used by the rest of this method.
            Point cur = viewMap.WCtoDC(point);

            // The outline lines are cleared on every draw, so each call shows only the rectangle
            // at the current point and does not accumulate outlines.
            this.Lines3DClear();

            // add bounding rectangle to cursor
            ToolBoundaryLegend legendTool = this.Tool as ToolBoundaryLegend;
            if (legendTool != null)
            {
                // A new polygon is built from the tool's rectangle so that the translation does
                // not move the tool's own Rect.
                Poly3 rect = new Poly3(legendTool.Rect);
                // change to click point
                rect.Translate(point.x, point.y, point.z);
                this.Lines3DAddPoly(rect);
            }

            // The outline has already been translated to the point, so the base draw gets the zero
            // vector to avoid offsetting it a second time.
            base.Draw(graphics, viewMap, Vector3.zeroVector);
        }

        /// <summary>
        /// Draws cursor in world view.
        /// </summary>
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
        }
    }
}
