/*
 * Draws the rubber-band preview for the ellipse tool in a 2D view. It queues an ellipse or line
 * built from the tool's points and the mouse point, and can add a diameter line. The base class
 * then draws the queued lines, followed by an XOR crosshair at the mouse. Semi-axes are measured
 * in view-manager coordinates for two of the types, and in world space for the three-point type.
 */
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using System.Drawing;

namespace Brivelin.CyCore.Cursors
{
	public class CursorEllipse: Cursor
	{
		public CursorEllipse(Tool Tool) : base(Tool)
		{
		}
		
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap2D map = viewMap as ViewMap2D;
			if (map == null) 
				return;
			
			Point c = viewMap.WCtoDC(point);
			Brivelin.CyMath.Vector3 center;
			double a = 0;
			double b = 0;
			
			Lines3DClear();
			ToolEllipse tl = Tool as ToolEllipse;
			if (tl != null) {
				if (tl.Count > 0) {
					Matrix4 trans = new Matrix4();
					trans.InitIdentity();
					ViewMan2D vman = map.ViewMan as ViewMan2D;
					if (vman != null)
						trans = vman.Transform;
					switch (tl.Type) {
						case ToolEllipse.EllipseType.TwoPointsRadius:
							Vector2 p0 = map.WorldCtoViewManC(tl.Points[0]);
							Vector2 vp = map.WorldCtoViewManC(point);
							// Point 0 is the center, and the semi-axes are the mouse's x and y
							// offsets from it: offsets (3,-2) give a=3, b=2.
							a = Util.Abs(vp.x - p0.x);
							b = Util.Abs(vp.y - p0.y);
							Poly3 p = new Ellipse3(tl.Points[0], a, b, trans.ZAxis).Discretize();
							Lines3DAddPoly(p);
							break;
						case ToolEllipse.EllipseType.ThreePoints:
							// The first two points fix the major axis: its angle sets the
							// rotation, and half their distance gives a. b is the mouse's distance
							// from their midpoint. With one point only, a line to the mouse is
							// shown.
							if (tl.Count > 1) {
								Vector3 po0 = tl.Points[0];
								Vector3 po1 = tl.Points[1];
								Vector3 po2 = point;
								
								double ang = (po1 - po0).Angle;
								center = po0.MidPoint(po1);
								a = (po1 - center).Length;
								b = (po2 - center).Length;
								Poly3 p1 = new Ellipse3(tl.Points[0].MidPoint(tl.Points[1]), a, b, trans.ZAxis, ang).Discretize();
								Lines3DAddPoly(p1);
							} else
								Lines3DAddLine(new Line3(tl.Points[0], point));
							break;
						case ToolEllipse.EllipseType.TwoPointsDiameter:
							Vector2 p0d = map.WorldCtoViewManC(tl.Points[0]);
							Vector2 vpd = map.WorldCtoViewManC(point);
							// The box from point 0 to the mouse is halved: corners (0,0) and (4,2)
							// give a=2, b=1 about their midpoint.
							Vector2 mid = p0d.MidPoint(vpd);
							a = Util.Abs(vpd.x - mid.x);
							b = Util.Abs(vpd.y - mid.y);
							center = tl.Points[0].MidPoint(point);
							Poly3 p1d = new Ellipse3(center, a, b, trans.ZAxis).Discretize();
							Lines3DAddPoly(p1d);
							break;
					}
					// The diameter line from the first point to the mouse is added on top of
					// whatever shape the type produced.
					if (tl.WithDiameter) {
						Lines3DAddLine(new Line3(tl.Points[0], point));			
					}
				}
			}
			// Base drawing and the crosshair run even when the tool is not a ToolEllipse or holds
			// no points.
			base.Draw(graphics, viewMap, Vector3.zeroVector);	
			
			using(Cursor.GdiXorDrawing draw = new Cursor.GdiXorDrawing(graphics, lineWidth, lineColor)) {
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
