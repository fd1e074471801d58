using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using System.Drawing;

namespace Brivelin.CyCore.Cursors
{
	/// <summary>
	/// Shows the frame of the print area, min to max from the pointer (the area ToolPrintArea prints),
	/// in 2D views. Other views draw nothing.
	/// </summary>
	public class CursorPrintArea: Cursor
	{
		private readonly Vector2 min;
		private readonly Vector2 size;

		public CursorPrintArea(Tool Tool, Vector2 min, Vector2 max) : base(Tool)
		{
			this.min = min;
			size = new Vector2(max.x - min.x, max.y - min.y);
			drawFlags = CursorDrawingFlags.None;
		}

		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap2D map = viewMap as ViewMap2D;
			if (map == null)
				return;

			Lines3DClear();
			Vector2 v = map.WorldCtoViewManC(point) + min;
			Poly3 p = new Poly3();
			p.Points.Add(map.ViewManCtoWorldC(v));
			p.Points.Add(map.ViewManCtoWorldC(new Vector2(v.x + size.x, v.y)));
			p.Points.Add(map.ViewManCtoWorldC(new Vector2(v.x + size.x, v.y + size.y)));
			p.Points.Add(map.ViewManCtoWorldC(new Vector2(v.x, v.y + size.y)));
			p.Points.Add(map.ViewManCtoWorldC(v));
			Lines3DAddPoly(p);
			base.Draw(graphics, viewMap, Vector3.zeroVector);
		}
	}
}
