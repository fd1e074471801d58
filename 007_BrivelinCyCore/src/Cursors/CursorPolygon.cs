/*
 * Previews the polygon tool. In 2D it queues the tool's polygon extended by the mouse point, so
 * the last edge follows the mouse, lets the base class draw it, and XOR-draws a crosshair. In 3D
 * it clears the reused node and redraws the crosswire and extended polygon, but only when the draw
 * flags allow 3D drawing.
 */
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using System.Drawing;

namespace Brivelin.CyCore.Cursors
{
	public class CursorPolygon: Cursor
	{
		public CursorPolygon(Tool Tool) : this(Tool, false)
		{
		}
		
		public CursorPolygon(Tool Tool, bool show3D) : base(Tool)
		{
			// With show3D false the flags are cleared, so Draw3D empties its node and returns
			// before drawing.
			if (show3D) 
				CreateDefaultCursor3D();
			else
				drawFlags = CursorDrawingFlags.None;
		}
		
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			Point c = viewMap.WCtoDC(point);
			ToolPolygon toolPly = Tool as ToolPolygon;
			if (toolPly != null && toolPly.Poly.PointCount > 0) {
				Lines3D.Clear();
				Poly3 ply3d = new Poly3(toolPly.Poly);
				ply3d.Points.Add(point);
				Lines3DAddPoly(ply3d);
				base.Draw(graphics, viewMap, new Vector3());
			}
			
			// The crosshair is drawn whether or not the tool has any points.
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
			// Lines and faces are cleared before the flag check, so the node is left empty when
			// DrawCursor3D is not set.
			visuFaces.ClearGeometry();
			if (!FlagSet.AnyFlagsSet(drawFlags, CursorDrawingFlags.DrawCursor3D))
				return;
			
			DrawCrosswire3D(point);
			
			ToolPolygon toolPly = tool as ToolPolygon;
			if (toolPly != null) {
				if (toolPly.Poly.PointCount > 0) {
					Poly3 p = (Poly3) toolPly.Poly.Clone();
					int i = p.Points.Add(point);
					DrawPolygon3D(p);
				}
			}
			
			map.AddVisuObject(visuObject);
		}
	}
}
