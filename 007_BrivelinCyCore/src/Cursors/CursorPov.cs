/*
 * Previews a point-of-view tool. Until the tool holds a point, Draw acts as its CursorStandard
 * base. Afterwards it draws a wedge at the start point: an arc at the mouse's distance, bounded by
 * two radii turned equally each way about Z from the start-to-mouse vector. Draw3D builds the same
 * wedge as segments in a reused group node, with the arc flattened to the start point's height,
 * plus an axis crosswire at the mouse.
 */
using Brivelin.CyCore.Tools;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using System.Drawing;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Cursors
{
	public class CursorPOV: CursorStandard
	{
		
		public CursorPOV(Tool tool, CursorStandard.CursorType cursorType) : base(tool, cursorType)
		{
			cursorCrossWireAlways = true;
			visuObject = SceneManager.CreateGroupNode();
			visuObject.LockDispose = true;
		}
		
		private void AddLineNode(Brivelin.CyMath.Vector3 p1, Vector3 p2, bool endless, bool StayOnTop, bool isSelected) {
			ColoredLine3 line = new ColoredLine3();
			line.Line.p1.CopyValuesFrom(p1);
			line.Line.p2.CopyValuesFrom(p2);
			line.Endless = endless;
			line.ParentNode = visuObject;	
			line.StayOnTop = StayOnTop;
			line.Selected = isSelected;
			int i = visuObject.Lines3D.Add(line);
		}
		
		private void AddCrossWireNodes(IViewMapGeo vm, Brivelin.CyMath.Vector3 p) {
			Brivelin.CyMath.Vector3 a = new Vector3(p);
			Brivelin.CyMath.Vector3 b = new Vector3(p);
			a.x -= 0.1;
			b.x += 0.1;
			AddLineNode(a, b, false, true, false);
			a.CopyValuesFrom(p);
			b.CopyValuesFrom(p);
			a.y -= 0.1;
			b.y += 0.1;
			AddLineNode(a, b, false, true, false);
			a.CopyValuesFrom(p);
			b.CopyValuesFrom(p);
			a.z -= 0.1;
			b.z += 0.1;
			AddLineNode(a, b, false, true, false);
		}
		
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ToolPOV pov = Tool as ToolPOV;
			// Non-POV tools and a POV tool without points fall back to the standard cursor, which
			// is given the real mouse point.
			if (pov == null || pov.Count < 1) {
				base.Draw(graphics, viewMap, point);
				return;
			}	
			
			ViewMap2D map = viewMap as ViewMap2D;
			if (map == null) 
				return;	
			
			Lines3DClear();
			
			// r is the length of vecR, so both rotated endpoints v1 and v2 lie on the arc's
			// circle. The arc runs from v2 to v1 about unitZ.
			double r = point.GetDistanceTo(pov.StartPoint);
			Vector3 vecR = point - pov.StartPoint;
			Vector3 center = pov.StartPoint;
			Vector3 v1 = center + vecR.RotatedZ(0.5235987755982988);
			Vector3 v2 = center + vecR.RotatedZ(-0.5235987755982988);
			Poly3 p = new Arc3(center, r, r, v2, v1, Vector3.unitZ).Discretize(false);
			Lines3DAddPoly(p);
			
			
			Lines3DAddLine(new Line3(center, v1));
			Lines3DAddLine(new Line3(center, v2));
			
			base.Draw(graphics, viewMap, Vector3.zeroVector);
		}
		
		public override void Draw3D(IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap3D map = viewMap as ViewMap3D;
			if (map == null) 
				return;	
			
			ToolPOV pov = Tool as ToolPOV;
			if (pov == null) 
				return;	
			
			if(visuObject == null) 
				return;

			visuObject.Lines3D.Clear();

			// The crosswire is added even before a start point exists; the wedge is added only
			// once one does.
			AddCrossWireNodes(viewMap, point);

			if(pov.Count >= 1){
				double r = point.GetDistanceTo(pov.StartPoint);
				Vector3 vecR = point - pov.StartPoint;
				Vector3 center = pov.StartPoint;
				Vector3 v1 = center + vecR.RotatedZ(0.5235987755982988);
				Vector3 v2 = center + vecR.RotatedZ(-0.5235987755982988);
				Poly3 p = new Arc3(center, r, r, v2, v1, Vector3.unitZ).Discretize(false);
				// Every arc vertex gets the start point's z, so the arc stays at the center's
				// height even if the mouse point is higher or lower. The loop joins consecutive
				// vertices as separate line nodes, PointCount-1 of them.
				p.Points[0].z = center.z;
			
				for (int i=1; i<p.PointCount; i++) {
					p.Points[i].z = center.z;
					AddLineNode(p.Points[i-1], p.Points[i], false, true, false);
				}
			
				AddLineNode(center, v1, false, true, false);
				AddLineNode(center, v2, false, true, false);
			}
			map.AddVisuObject(visuObject);
		}
	}
	
}
