/*
 * Draws the rubber-band preview for the circle tool in a 2D view. Once the tool holds a point, it
 * derives a center and radius from the stored points and the mouse point, according to the tool's
 * circle type. It then discretizes a circle about the view transform's Z axis into the base
 * cursor's line list, has the base class draw it, and XOR-draws a small crosshair at the mouse.
 * Nothing, not even the crosshair, is drawn for non-2D views, other tools, or a tool with no
 * points.
 */
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using System.Drawing;
using System.Drawing.Drawing2D;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Cursors
{
	public class CursorCircle: Cursor
	{
		public CursorCircle(Tool Tool) : base(Tool)
		{
		}
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap2D map = viewMap as ViewMap2D;
			if (map == null) 
				return;
			
			Point c = viewMap.WCtoDC(point);
			Brivelin.CyMath.Vector3 center = new Vector3();
			double r = 0;
			Lines3DClear();
			ToolCircle circleTool = Tool as ToolCircle;
			if (circleTool != null) {
				if (circleTool.Count > 0) {
					Matrix4 trans = new Matrix4();
					trans.InitIdentity();
					ViewMan2D vman = map.ViewMan as ViewMan2D;
					// Without a ViewMan2D the identity matrix stays, so the circle's normal is the
					// identity Z axis.
					if (vman != null)
						trans = vman.Transform;
					
					switch (circleTool.Type) {
						case ToolCircle.CircleType.TwoPointsRadius:
							r = circleTool.Points[0].GetDistanceTo(point);
							center = circleTool.Points[0];
							break;
						case ToolCircle.CircleType.ThreePoints:
							// With only one stored point, the three-point type is previewed as the
							// circle whose diameter runs from that point to the mouse.
							if(circleTool.Count == 1)
								goto case ToolCircle.CircleType.TwoPointsDiameter;
							Vector2 p1 = map.WorldCtoViewManC(circleTool.Points[0]);
							Vector2 p2 = map.WorldCtoViewManC(circleTool.Points[1]);
							Vector2 p3 = map.WorldCtoViewManC(point);
							Vector2 vecc = ToolCircle.GetCenterFromThreePoints(p1, p2, p3);
							// When no center comes back, r stays 0 and center keeps its default
							// value.
							if (vecc != null) {
								r = vecc.GetDistanceTo(p3);
								center = map.ViewManCtoWorldC(vecc);
							}
							break;
						case ToolCircle.CircleType.TwoPointsDiameter:
							r = circleTool.Points[0].GetDistanceTo(point) / 2;
							center = circleTool.Points[0].MidPoint(point);
							break;
						case ToolCircle.CircleType.TwoPointsRectangle:
							center = circleTool.Points[0].MidPoint(point);
							Vector2 p = map.WorldCtoViewManC(circleTool.Points[0]);
							Vector2 p0 = map.WorldCtoViewManC(point);
							double r1 = Util.Abs(p0.y - p.y) / 2.0;
							double r2 = Util.Abs(p0.x - p.x) / 2.0;
							// The circle fits inside the dragged box, so r is half the shorter
							// side: offsets of 6 in x and 4 in y give r = 2.
							r = r1;
							if (r2 < r1)
								r = r2;
							break;
					}
					Poly3 poly = new Circle3(center, r, trans.ZAxis).Discretize();
					Lines3DAddPoly(poly);
					base.Draw(graphics, viewMap, Vector3.zeroVector);
					
					using(Cursor.GdiXorDrawing draw = new Cursor.GdiXorDrawing(graphics, lineWidth, lineColor)) {
						// Each crosshair arm reaches 10 device pixels either side of the mouse
						// point.
						Point p1 = new Point(c.X, c.Y - 10);
						Point p2 = new Point(c.X, c.Y + 10);
						draw.DrawLine(p1, p2);
						p1.X = c.X - 10;
						p1.Y = c.Y;
						p2.X = c.X + 10;
						p2.Y = c.Y;
						draw.DrawLine(p1, p2);
					}
				}
			}
		}
	}
}
