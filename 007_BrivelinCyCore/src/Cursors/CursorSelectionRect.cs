/*
 * Draws a rubber-band selection rectangle from the select tool's first point to the pointer.
 */
#region USING_DIRECTIVES

using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyCore.Tools;

#endregion // USING_DIRECTIVES


namespace Brivelin.CyCore.Cursors
{
    #region CLASS CursorSelectionRect

    public class CursorSelectionRect : Cursor
    {
        public CursorSelectionRect(Tool Tool)
            : base(Tool)
        {
        }

        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            Point p2 = viewMap.WCtoDC(point);

            using (GdiXorDrawing xdraw = new GdiXorDrawing(graphics, lineWidth, lineColor))
            {
                ToolSelect tool = this.Tool as ToolSelect;
                // Nothing is drawn for any other tool. FirstPoint is converted without a check, so
                // it must be set before this cursor draws.
                if (tool != null)
                {
                    Point p1 = viewMap.WCtoDC(tool.FirstPoint);
                    xdraw.DrawRectangle(p1, p2);
                }
            }
        }
    }
    #endregion // CLASS CursorSelectionRect
}
