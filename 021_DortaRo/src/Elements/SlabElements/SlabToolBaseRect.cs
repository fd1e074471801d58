/*
 * Builds a rectangular slab from picked points. While no reference plane exists, a picked point
 * defines it. With one collected point, the snapped target becomes corner P1 and the cursor shows
 * a rectangle. Later, the next target becomes P2, the outline is built from both corners, the slab
 * is inserted and the tool resets.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;

namespace DortaRo.Elements.SlabElements
{
	/// <summary>
	/// Rechteckplatte
	/// </summary>
	public class SlabToolBaseRect : SlabToolBase
	{
		/// <summary>
		/// Erzeugung 
		/// </summary>
		public SlabToolBaseRect(Document doc, BFoil foil, string undoText) : base(doc, foil, undoText)
		{
			restrictToWorkingPlane = false;
			// Starting with no plane sends the first TransferPoint call into the branch that
			// derives the plane from the picked point.
			referencePlane = null;
		}

		/// <summary>
		/// 3dCursor
		/// </summary>
		public override void CreateCursor()
		{
			cursor = new Cursor3dSlabRect(this);
		}

		/// <summary>
		/// Neue Punkte schrittweise übergeben
		/// </summary>
		protected override Tool.Result TransferPoint(Vector3 point)
		{
			Tool.Result result = base.TransferPoint(point);
			if (object.ReferenceEquals(base.Referenceplane, null))
			{
				bool rs = SetReferencePlane(point);
				UniversalCursor3D.CursorFlags = 0;
				UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire;
			}
			else if (base.Count == 1)
			{
				P1 = new Vector3(targetPoint);
				UniversalCursor3D.CursorFlags = 0;
				UniversalCursor3D.CursorFlags = Common.Tools.Cursor3dUniversalFlags.crosswire | Common.Tools.Cursor3dUniversalFlags.rect | Common.Tools.Cursor3dUniversalFlags.crossWireBoxWithoutCoordinateSymbol;
			}
			else if (base.Count > 1)
			{
				P2 = new Vector3(targetPoint);
				// Both corners are mapped into plane coordinates so min/max yields a rectangle
				// aligned to the plane axes, e.g. p=(4,1) and q=(2,3) give min (2,1) and max
				// (4,3).
				Vector3 p = base.ReferenceplaneMatrixInvers.MultPoint(P1);
				Vector3 q = base.ReferenceplaneMatrixInvers.MultPoint(P2);
				Vector3 min = new Vector3(Math.Min(p.x, q.x), Math.Min(p.y, q.y), Math.Min(p.z, q.z));
				Vector3 max = new Vector3(Math.Max(p.x, q.x), Math.Max(p.y, q.y), Math.Max(p.z, q.z));
				base.Poly.Points.Clear();
				// Corners are laid at local z=0 in loop order (min,min), (max,min), (max,max),
				// (min,max), then mapped back to world space.
				int ip0 = base.Poly.Points.Add(base.ReferenceplaneMatrix.MultPoint(new Vector3(min.x, min.y, 0.0)));
				int ip1 = base.Poly.Points.Add(base.ReferenceplaneMatrix.MultPoint(new Vector3(max.x, min.y, 0.0)));
				int ip2 = Poly.Points.Add(base.ReferenceplaneMatrix.MultPoint(new Vector3(max.x, max.y, 0.0)));
				int ip3 = Poly.Points.Add(base.ReferenceplaneMatrix.MultPoint(new Vector3(min.x, max.y, 0.0)));
				CreateAndInsert();
				Tool.Result result2 = ResetTool();
				return result2;
			}
			return default(Tool.Result);
		}
	}
}
