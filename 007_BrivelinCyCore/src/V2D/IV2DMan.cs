/*
 * Declares the contract for placing 2D view objects tied to a base object, either from geometry
 * plus marker, line or fill properties or as ready-made objects, and for querying them back.
 */
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;


namespace Brivelin.CyCore.V2D
{
	public interface IV2DMan 
	{
		void InsertPoint(BaseObject baseObject, 
			Vector3 point, 
			MarkerProperties markerProps, 
			V2DObjectBehaviorFlags objectBehaviorFlags);

		void InsertLineSegment(BaseObject baseObject, 
			Vector3 point1, 
			Vector3 point2, 
			LineProperties lineProps, 
			V2DObjectBehaviorFlags objectBehaviorFlags);

		/// <summary>
		/// This overload takes 2D coordinates instead of 3D points, with the same properties and
		/// flags.
		/// </summary>
		void InsertLineSegment(BaseObject baseObject, 
			Vector2 point1, 
			Vector2 point2, 
			LineProperties lineProps, 
			V2DObjectBehaviorFlags objectBehaviorFlags);

		void InsertInfiniteLine(BaseObject baseObject, 
			Vector3 point1, 
			Vector3 point2, 
			LineProperties lineProps, 
			V2DObjectBehaviorFlags objectBehaviorFlags);

		/// <summary>
		/// Four corner points are given separately, with both line and fill properties.
		/// </summary>
		void InsertRect(BaseObject baseObject, 
			Vector3 pt1, 
			Vector3 pt2,
			Vector3 pt3,
			Vector3 pt4,
			LineProperties lineProps, 
			FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags);

		void InsertPoly3Ex(BaseObject baseObject, 
			Poly3Ex poly, 
			LineProperties lineProps, 
			FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags);
		
		void InsertPoly2Ex(BaseObject baseObject, 
			Poly2Ex poly, 
			LineProperties lineProps, 
			FillProperties fillProps,
			V2DObjectBehaviorFlags objectBehaviorFlags);

		void InsertV2DObject(BaseObject baseObject, 
			V2DObject v2dObject);

		/// <summary>
		/// This takes a ViewMap2D alongside the 2D point, and the matches come back as a collection
		/// list.
		/// </summary>
		V2DObjectCollList V2DObjectsContainingPoint(ViewMap2D viewMap, Vector2 point);

		Line2List Get2DLines(BaseObject baseObject);
	}
}
