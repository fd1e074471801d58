/*
 * Draws an XOR rubber-band preview for an ImageTool while its points are picked. For the two-point
 * type it outlines the rectangle from the start point to the mouse. For the three-point type it
 * first shows the base edge as a line. After two points it shows the full rectangle, whose height
 * is the mouse's distance from that edge.
 */
using System;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PlugIns.Graphics2D;

namespace Brivelin.PlugIns.Graphics2D {
	//////////////////////////////////////////////////////////////////////
	// 
	//  Class CursorImage
	//
	//////////////////////////////////////////////////////////////////////
	public class CursorImage : Cursor {
		//reminder: in user mouse coordinates the top left corner of the screen is (0,0) and y increases going down, x increases going to the right
		#region Constructor

		public CursorImage(Tool Tool)
			: base(Tool) {
		}

		#endregion Constructor

		//////////////////////////////////////////////////////////////////////
		// Draw the rectangle
		//////////////////////////////////////////////////////////////////////

		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point) {
			Point dcMouse = viewMap.WCtoDC(point);

			// The XOR drawing is disposed when the using block ends; for any tool other than an
			// ImageTool nothing is drawn.
			using (Cursor.GdiXorDrawing xor = new Cursor.GdiXorDrawing(graphics)) {
				ImageTool tool = Tool as ImageTool;
				if (tool != null) {
					switch (tool.Type) {
						case ToolRectangle.RectType.TwoPoints:
							// Before the first point there is no start corner, so nothing is
							// drawn.
							if (tool.Count > 0) {
								//draw the selection rectangle
								Point start = viewMap.WCtoDC(tool.StartPoint);

								xor.DrawRectangle(start, dcMouse);
							}
							break;

						case ToolRectangle.RectType.ThreePoints:
							if (tool.Count == 1) {
								Point p1 = viewMap.WCtoDC(tool.StartPoint);
								Point p2 = viewMap.WCtoDC(point);

								xor.DrawLine(p1, p2);
							}

							if (tool.Count == 2) {
								// Only x and y are used, and corners are mapped back with z 0, so
								// this preview is computed in the world xy plane.
								Vector2 v1 = new Vector2(tool.Points[0].x, tool.Points[0].y);
								Vector2 v2 = new Vector2(tool.Points[1].x, tool.Points[1].y);
								Vector2 v3 = new Vector2(point.x, point.y);
								Vector2 v4 = v2.Subtracted(v1);
								Vector2 normal;

								// The normal's direction depends on the mouse's side of P0→P1. v5
								// lies one unit from the mouse along it, giving a line through the
								// mouse perpendicular to the edge.
								if (v3.OnLeftSide(v1, v2)) {
									normal = v4.PerpendicularedRight();
								}
								else {
									normal = v4.Perpendiculared();
								}
								normal.Normalize();
								Vector2 v5 = v3.AddedToPoint(1, normal);

								// The intersection is the mouse's foot on the edge line; without a
								// hit nothing is drawn.
								Intersection2.LineIntersectionResult inres = Intersection2.IntersectionTwoLines(v1, v2, v3, v5);

								if (inres.Hit) {
									// Example: P0 (0,0), P1 (4,0) and mouse (1,3) give foot (1,0)
									// and dist 3; the other two corners lie 3 from P1 and P0 along
									// the inverted normal.
									double dist = v3.Subtracted(inres.IntersectionPoint).Length;

									v3 = v2.AddedToPoint(dist, normal.Inverted());
									v4 = v1.AddedToPoint(dist, normal.Inverted());

									// The edges are drawn in order from P0 to P1, then to the
									// third corner, then to the fourth corner, and back to P0.
									Point start1 = viewMap.WCtoDC(new Vector3(v1.x, v1.y, 0.0));
									Point end1 = viewMap.WCtoDC(new Vector3(v2.x, v2.y, 0.0));
									xor.DrawLine(start1, end1);
									start1 = viewMap.WCtoDC(new Vector3(v2.x, v2.y, 0.0));
									end1 = viewMap.WCtoDC(new Vector3(v3.x, v3.y, 0.0));
									xor.DrawLine(start1, end1);
									start1 = viewMap.WCtoDC(new Vector3(v3.x, v3.y, 0.0));
									end1 = viewMap.WCtoDC(new Vector3(v4.x, v4.y, 0.0));
									xor.DrawLine(start1, end1);
									start1 = viewMap.WCtoDC(new Vector3(v4.x, v4.y, 0.0));
									end1 = viewMap.WCtoDC(new Vector3(v1.x, v1.y, 0.0));
									xor.DrawLine(start1, end1);
								}
							}
							break;
					}
				}
			}
		}
	}
}
