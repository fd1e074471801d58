/*
 * Marks which triangle edges are shared with another triangle in a list. Each flag is stored as a
 * bool in the Tag of the edge's first vertex, where edge e runs from vertex e to vertex (e+1) mod
 * 3. FindNeighbours clears every vertex tag, then passes each unordered pair of triangles once to
 * TriangleSetNeighbourEdges. That method compares the unflagged edges of both triangles and flags
 * the first pair whose end points agree within tolerance in either direction. hPolyLine is a 2D
 * polyline that carries an opaque tag.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyMath.HiddenLine
{
	public sealed class TriangleNeighbours
	{
		#region [Constructor]

	    private TriangleNeighbours() {}

		#endregion

		#region [PublicMethods]

	    public static void TriangleSetFlag(Geo3D.Triangle3 t, int edge, bool flag)
		{
			if (edge == 0)
				t.p1.Tag = (bool)flag;
			if (edge == 1)
				t.p2.Tag = (bool)flag;
			if (edge == 2)
				t.p3.Tag = (bool)flag;
		}

		public static bool TriangleGetFlag(Geo3D.Triangle3 t, int edge)
		{
			// Any edge index other than 1 or 2 reads p1, as TriangleGetVectorRef does; a tag
			// holding anything but a bool counts as not flagged.
			object _flag = t.p1.Tag;
			if (edge == 1)
				_flag = t.p2.Tag;
			if (edge == 2)
				_flag = t.p3.Tag;
			return (_flag is bool) && (bool)_flag;
		}

	    public static bool LinePointsNearEqual(Vector3 p1, Vector3 p2, Vector3 p3, Vector3 p4, double dTol)
		{
			if (p1.GetDistanceTo(p3) < dTol)
				if (p2.GetDistanceTo(p4) < dTol)
					return true;
			// The second test accepts the same edge traversed the other way, so A-B matches B-A.
			if (p2.GetDistanceTo(p3) < dTol)
				if (p1.GetDistanceTo(p4) < dTol)
					return true;
			return false;
		}

		public static Vector3 TriangleGetVectorRef(Geo3D.Triangle3 t, int index)
		{
			if (index == 0)
				return t.p1;
			if (index == 1)
				return t.p2;
			return t.p3;
		}

	    public static void TriangleSetNeighbourEdges(Geo3D.Triangle3 T1,
				Geo3D.Triangle3 T2, double dTol) 
		{
			try
			{
				Vector3 i1 = null, i2 = null, j1 = null, j2 = null;

				for (int e1 = 0; e1 < 3; e1++)
				{
					if (!TriangleGetFlag(T1, e1))
					{
						for (int e2 = 0; e2 < 3; e2++)
						{
							if (!TriangleGetFlag(T2, e2))
							{
								int _nextEdge1 = e1 + 1;
								if (_nextEdge1 > 2)
									_nextEdge1 = 0;
								int _nextEdge2 = e2 + 1;
								if (_nextEdge2 > 2)
									_nextEdge2 = 0;
								i1 = TriangleGetVectorRef(T1, e1);
								i2 = TriangleGetVectorRef(T1, _nextEdge1);
								j1 = TriangleGetVectorRef(T2, e2);
								j2 = TriangleGetVectorRef(T2, _nextEdge2);
								if (LinePointsNearEqual(i1, i2, j1, j2, dTol))
								{
									TriangleSetFlag(T1, e1, true);
									TriangleSetFlag(T2, e2, true);
									// Stops after the first match, so one call flags at most one
									// edge on each triangle.
									return;
								}
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				Brivelin.PrilaZo.Logging.Log(null,
					e.Message + A.QW.L(3304) + e.StackTrace);
			}
		}

		public static void FindNeighbours(Triangle3List tList)
		{
			double _tol = 1e-5;
			int _count = tList.Count;
			bool _flag = false;
			foreach (Geo3D.Triangle3 _t in tList)
			{
				_t.p1.Tag = (bool)_flag;
				_t.p2.Tag = (bool)_flag;
				_t.p3.Tag = (bool)_flag;
			}

			for (int i = 0; i < _count; i++)
				for (int _j = i + 1; _j < _count; _j++)
					TriangleSetNeighbourEdges(tList[i], tList[_j], _tol);
		}

		#endregion
	}

	public class hPolyLine : Geo2D.Poly2
	{
		#region [Private Types]

		private object m_tag = null;

		#endregion

		#region [Constructors]

		public hPolyLine(object tag)
		{
			m_tag = tag;
		}

		#endregion

		#region [Public Properties]

		public object HiddenTag
		{
			get { return m_tag; }
		}
		#endregion
	}
}
