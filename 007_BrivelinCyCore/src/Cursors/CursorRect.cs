/*
 * Cursors for the rectangle tool. CursorRectangle previews a rectangle in 2D views, then XOR-draws
 * a crosshair. The two-point type is axis-aligned in view-manager coordinates; the three-point
 * type is built from a first edge and a perpendicular offset. Its Draw3D can add the base class's
 * 3D crosswire and rectangle. CursorRectZoom draws only in the view where the drag started, and in
 * 3D outlines the drag box on view rays at one shared distance.
 */
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using System.Drawing;

namespace Brivelin.CyCore.Cursors
{
	public class CursorRectangle: Cursor
	{
		public CursorRectangle(Tool Tool) : this(Tool, false) 
		{
		}
		
		public CursorRectangle(Tool Tool, bool show3D) : base(Tool)
		{
			if (show3D) 
				CreateDefaultCursor3D();
			else
				drawFlags = CursorDrawingFlags.None;
		}
		
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap2D map = viewMap as ViewMap2D;
			if (map == null) 
				return;
			
			Point c = viewMap.WCtoDC(point);
			Lines3DClear();
			ToolRectangle rectangle = Tool as ToolRectangle;
			if (rectangle != null) {
				if (rectangle.Count > 0) {
					switch (rectangle.Type) {
						case ToolRectangle.RectType.TwoPoints:
							Poly3 p = new Poly3();
							// Corners are formed in view-manager coordinates, so the box stays
							// axis-aligned in the view, and are then mapped back to world; v1 is
							// added again to close the outline. Start (0,0) and mouse (4,3) give
							// corners (0,0), (4,0), (4,3), (0,3).
							Vector2 v2 = map.WorldCtoViewManC(rectangle.Points[0]);
							Vector2 v2p = map.WorldCtoViewManC(point);
							Vector2 v2x = new Vector2(v2p.x, v2.y);
							Vector2 v2y = new Vector2(v2.x, v2p.y);
							
							Vector3 v1 = map.ViewManCtoWorldC(v2);
							Vector3 v1x = map.ViewManCtoWorldC(v2x);
							Vector3 v1p = map.ViewManCtoWorldC(v2p);
							Vector3 v1y = map.ViewManCtoWorldC(v2y);
							int index1 = p.Points.Add(v1);
							int index2 = p.Points.Add(v1x);
							int index3 = p.Points.Add(v1p);
							int index4 = p.Points.Add(v1y);
							int index5 = p.Points.Add(v1);
							Lines3DAddPoly(p);
							break;
						case ToolRectangle.RectType.ThreePoints:
							// With one point, only the first edge is previewed, as a line to the
							// mouse.
							if (rectangle.Count == 1) {
								Lines3DAddLine(new Line3(rectangle.StartPoint, point));
							}
							if (rectangle.Count == 2) {
								// vPerp is the mouse's offset from the PerpendicularPoint result
								// on the first edge's line. Adding it to both stored points gives
								// the far edge, and the four lines close the rectangle.
								Vector3 p2 = new Line3(rectangle.Points[0], rectangle.Points[1]).PerpendicularPoint(point);
								Vector3 vPerp = point - p2;
								Vector3 v3 = rectangle.Points[1] + vPerp;
								Vector3 v4 = rectangle.Points[0] + vPerp;
								Lines3DAddLine(new Line3(rectangle.Points[0], rectangle.Points[1]));
								Lines3DAddLine(new Line3(rectangle.Points[1], v3));
								Lines3DAddLine(new Line3(v3, v4));
								Lines3DAddLine(new Line3(v4, rectangle.Points[0]));
							}
							break;
					}
					
				}
			}
			// Base drawing and the crosshair run even when nothing was queued.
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
		
		public override void Draw3D(IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap3D map = viewMap as ViewMap3D;
			if (map == null) 
				return;
			
			if(visuObject == null) 
				return;
			
			visuObject.Lines3D.Clear();
			visuFaces.ClearGeometry();
			if (!FlagSet.AnyFlagsSet(drawFlags, CursorDrawingFlags.DrawCursor3D))
				return;
			
			DrawCrosswire3D(point);
			// The tool is passed as ToolNPoints, so any tool of another type arrives as null.
			DrawRectangle3D(tool as ToolNPoints, point);

			map.AddVisuObject(visuObject);
		}
	}
	
	
	/// <summary>
	/// Zoom-box cursor: it is built without show3D, but its own Draw3D ignores the draw flags and
	/// creates a node when none exists.
	/// </summary>
	public class CursorRectZoom: CursorRectangle
	{
		public CursorRectZoom(Tool Tool) : base(Tool)
		{
		}
		
		private void AddLineNode(Brivelin.CyMath.Vector3 p1, Vector3 p2) {
			ColoredLine3 line = new ColoredLine3();
			line.Line.p1.CopyValuesFrom(p1);
			line.Line.p2.CopyValuesFrom(p2);
			line.Endless = false;
			line.ParentNode = visuObject;	
			line.StayOnTop = true;
			line.Selected = false;
			int i = visuObject.Lines3D.Add(line);
		}
		
		public override void Draw3D(IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap3D map = viewMap as ViewMap3D;
			if (map == null) 
				return;
			ToolRectangle r = Tool as ToolRectangle;
			// Only the view where the drag began draws the box, and only once a start point
			// exists.
			if (r == null || r.Count <= 0 || r.StartViewMap != viewMap) 
				return;
			
			if(visuObject == null) {
				visuObject = MeltaBex.Public.SceneManager.CreateGroupNode();
				visuObject.LockDispose = true;
			}
			Point d1 = viewMap.WCtoDC(r.Points[0]);
			Point d2 = viewMap.WCtoDC(point);
			Point d1b = new Point(d1.X, d2.Y);
			Point d2b = new Point(d2.X, d1.Y);
			Ray r1 = viewMap.GetViewRay(d1);
			Ray r2 = viewMap.GetViewRay(d2);
			Ray r1b = viewMap.GetViewRay(d1b);
			Ray r2b = viewMap.GetViewRay(d2b);
			// The corners come from view rays through the screen-space box corners. Each ray is
			// scaled by one shared distance: the mean of the distances from the two cross-corner
			// ray origins to the start and mouse points. This places the outline near the depth of
			// the picked points.
			double dist = (r1b.origin.GetDistanceTo(r.Points[0]) + r1b.origin.GetDistanceTo(point) + r2b.origin.GetDistanceTo(r.Points[0]) + r2b.origin.GetDistanceTo(point)) / 4.0;
			Vector3 v1 = r1.origin + r1.direction * dist;
			Vector3 v2 = r2.origin + r2.direction * dist;
			Vector3 v1b = r1b.origin + r1b.direction * dist;
			Vector3 v2b = r2b.origin + r2b.direction * dist;
			visuObject.Lines3D.Clear();
			// Each drag corner is joined to both mixed corners, giving the four sides.
			AddLineNode(v1, v1b);
			AddLineNode(v1, v2b);
			AddLineNode(v2, v1b);
			AddLineNode(v2, v2b);
			
			map.AddVisuObject(visuObject);
		}
		
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			// Only a ViewMap2D that started the drag draws anything here, including the crosshair;
			// every other view gets nothing.
			if (viewMap is ViewMap2D) {
				ToolRectangle r = Tool as ToolRectangle;
				if (r != null) {
					if (r.StartViewMap == viewMap) {
						base.Draw(graphics, viewMap, point);
					}
				}
			}
		}
	}
}
