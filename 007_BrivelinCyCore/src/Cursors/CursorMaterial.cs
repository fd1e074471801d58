/*
 * Shows a 3D crosswire at the mouse point in 3D views. It uses a group scene node created once in
 * the constructor and refilled on every Draw3D call. Draw3D empties the node, adds three short
 * segments along the world X, Y and Z axes centered on the point, and hands the node to the view
 * map.
 */
using Brivelin.CyCore.Tools;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Cursors
{
	public class CursorMaterial: Cursor
	{ 
		public CursorMaterial(Tool tool) : base(tool)
		{
			visuObject = SceneManager.CreateGroupNode();
			visuObject.LockDispose = true;
		}

		private void AddLineNode(Brivelin.CyMath.Vector3 p1, Vector3 p2, bool endless, bool StayOnTop, bool isSelected) {
			ColoredLine3 line = new ColoredLine3();
			// Coordinates are copied into the line's own endpoints, so callers may keep mutating
			// the vectors they passed.
			line.Line.p1.CopyValuesFrom(p1);
			line.Line.p2.CopyValuesFrom(p2);
			line.Endless = endless;
			line.ParentNode = visuObject;	
			line.StayOnTop = StayOnTop;
			line.Selected = isSelected;
			visuObject.Lines3D.Add(line);
		}
		
		private void AddCrossWireNodes(IViewMapGeo vm, Brivelin.CyMath.Vector3 p) {
			Brivelin.CyMath.Vector3 a = new Vector3(p);
			Brivelin.CyMath.Vector3 b = new Vector3(p);
			// Each arm is 0.2 units long, centered on p. a and b are reset from p before each axis
			// so the offsets do not accumulate.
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
		
		public override void Draw3D(IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
		{
			ViewMap3D map = viewMap as ViewMap3D;
			if (map == null) 
				return;	
			if(visuObject == null) 
				return;

			// Clearing first stops lines from earlier mouse positions piling up in the reused
			// node.
			visuObject.Lines3D.Clear();
			
			AddCrossWireNodes(viewMap, point);
			
			map.AddVisuObject(visuObject);
		}
		
	}
}
