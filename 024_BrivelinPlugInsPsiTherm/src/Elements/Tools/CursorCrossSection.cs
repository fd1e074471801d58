/*
 * Draws the outline of a cross-section polygon on top of the standard crosshair cursor, and it
 * follows the mouse in a 2D view. The polygon comes from the tool when the tool implements
 * IToolCrossSection. It is shifted by the cursor point plus the tool's toggle offset, and its
 * closed outline is drawn edge by edge in XOR mode. In other views only the base cursor appears,
 * and exceptions are logged instead of being passed on.
 */
using System;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Cursors;
using Brivelin.PlugIns.PsiTherm.Forms;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
	public class CursorCrossSection : CursorStandard
	{
		public CursorCrossSection(Tool tool, CursorType cursorType)
		    : base(tool, cursorType)
		{
            this.cursorCrossWireAlways = true;
		}

		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			base.Draw(graphics, viewMap, point);

		    try
		    {
                IToolCrossSection toolCrossSection = this.Tool as IToolCrossSection;
                if (toolCrossSection != null)
                {
                    // Only the view manager the tool started in shows the outline; every other
                    // view keeps just the base cursor.
                    if (viewMap.ViewMan != this.Tool.StartViewMap.ViewMan)
                    {
                        return;
                    }

                    ViewMap2D viewMap2d = viewMap as ViewMap2D;
                    if (viewMap2d == null)
                    {
                        return;
                    }

                    if (!(viewMap.ViewMan is ViewMan2D))
                    {
                        return;
                    }

                    // The outline's reference sits at the cursor plus the currently selected
                    // toggle offset, so cycling offsets moves the polygon relative to the mouse.
                    double offsetx = point.x + this.Tool.ToggleOffset.x;

                    double offsety = point.y + this.Tool.ToggleOffset.y;

                    Poly2 poly = new Poly2(toolCrossSection.GetCrossSectionPoly());
                    poly.Translate(offsetx, offsety);

                    for (int i = 0; i < poly.Points.Count; i++)
                    {
                        Point p1 = viewMap2d.ViewManCtoDC(poly.Points[i]);
                        // The modulo wraps the last vertex back to the first and closes the
                        // outline: with 4 points, i = 3 joins point 3 to point 0.
                        Point p2 = viewMap2d.ViewManCtoDC(poly.Points[(i + 1) % poly.Points.Count]);
                        using (Cursor.GdiXorDrawing gdi = new Cursor.GdiXorDrawing(graphics, this.lineWidth, this.lineColor))
                        {
                            gdi.DrawLine(p1, p2);
                        }
                    }
                }
		    }
		    catch (System.Exception e)
		    {
		        // Only the stack trace is logged; the rest of the outline for this frame is not
		        // drawn.
		        Logging.Log(this, e.StackTrace, LoggingType.Error);
		    }

		}
	}

   




}
