/*
 * Draws a U-value arrow on top of the standard crosshair cursor while an A.ToolUValueSection tool
 * is running. The tool must be in the 2D view it started in and must have both a direction and a
 * snap line. The arrow's base is the point the snap line yields for the cursor, and the arrow
 * points along the tool's direction. The arrow polygon from the tool's properties, sized by
 * ExtendedLength, is moved into that frame and drawn as a closed XOR outline.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
using System.Drawing;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    class CursorUValue : CursorStandard
    {
        public CursorUValue(Tool tool, CursorStandard.CursorType cursorType)
            : base(tool, cursorType)
        {
            this.cursorCrossWireAlways = true;
	    }

        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            base.Draw(graphics, viewMap, point);

            try
            {
                A.ToolUValueSection toolUValue;
                toolUValue = this.Tool as A.ToolUValueSection;
                if (toolUValue != null)
                {
                    // The cast to Tool gives access to StartViewMap; other view managers get only
                    // the base cursor.
                    if (viewMap.ViewMan != ((Tool)toolUValue).StartViewMap.ViewMan)
                    {
                        return;
                    }

                    ViewMap2D viewMap2d;
                    viewMap2d = viewMap as ViewMap2D;
                    if (viewMap2d == null)
                    {
                        return;
                    }

                    if (!(viewMap.ViewMan is ViewMan2D))
                    {
                        return;
                    }

                    // Without a direction or a snap line there is no frame to place the arrow in,
                    // so only the crosshair is drawn.
                    if (toolUValue.Direction == null)
                    {
                        return; 
                    }

                    if (toolUValue.SnapLine == null)
                    {
                        return;   
                    }

                    // Only x and y of Direction are used and z is forced to 0, which keeps the
                    // arrow in the drawing plane.
                    Vector3 v3dCourserPos = new Vector3(toolUValue.Direction.x, toolUValue.Direction.y, 0);    //Vertex C
                    
                    Vector3 v3dRefLinePoint = new Vector3(toolUValue.SnapLine.PerpendicularPoint(new Vector2(point)));     //Vertex A
                    // B is A shifted by the direction, so the frame runs from A toward B. For
                    // example, A = (3,0,0) with direction (0,1) gives B = (3,1,0).
                    Vector3 v3dRefLineDirStartEndPoint = v3dRefLinePoint + v3dCourserPos;  //Vertex B

                    // The polygon is built at the origin, and this matrix from the two points
                    // moves it onto the snap line.
                    Matrix4 m = new Matrix4(Matrix34.FromTwoPoints(v3dRefLinePoint, v3dRefLineDirStartEndPoint));

                    Poly2 pol = toolUValue.UValueProps.GetArrowPolyLocationZero(toolUValue.ExtendedLength);
                    pol.Transform(m);

                    for (Int32 i = 0; i < pol.Points.Count; i++)
		            {
                        Point p1 = viewMap2d.ViewManCtoDC(pol.Points[i]);
                        // The modulo closes the arrow outline by joining the last vertex back to
                        // the first.
                        Point p2 = viewMap2d.ViewManCtoDC(pol.Points[(i + 1) % pol.Points.Count]);

                        using (Cursor.GdiXorDrawing gdi = new Cursor.GdiXorDrawing(graphics, this.lineWidth, this.lineColor))
                        {
                            gdi.DrawLine(p1, p2);
                        }
		            }
                }
		    }
		    catch (Exception e)
	        {
		        // Failures only log the stack trace; the arrow is simply missing for that frame.
		        Logging.Log(this, e.StackTrace, LoggingType.Error);
		    }
	    }
    }
}
