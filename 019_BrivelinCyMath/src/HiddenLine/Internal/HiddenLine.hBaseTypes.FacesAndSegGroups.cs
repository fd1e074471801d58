/*
 * Holds the internal geometry of the hidden-line code and turns visible segments into 2D
 * polylines. Faces reach the owner's separate x, y and z coordinate arrays through VertexIndex and
 * derive a unit-normal plane and a bounding box, and the box registers each face edge with the
 * owner. hVisSegGroup collects VisSeg objects; FindPolyLines calls BuildPoints, which sorts
 * segment ends by x and then by y, merges points that match within depthTolerance and renumbers
 * the edges. It then walks a sorted adjacency table with TracePolyLine, chaining edges into
 * hPolyLine objects and merging collinear steps.
 */
using System;
using System.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath;

namespace Brivelin.CyMath.HiddenLine.Internal
{
	#region Internal Classes
	/// <summary>
	/// 3D segment with its axis-aligned bounding box; Next chains segments into a singly linked
	/// list.
	/// </summary>
	internal class Segment3
	{
		public object Tag;

		public int Index;

		public int Mark;

		public Brivelin.CyMath.Vector3 Min;

		public Brivelin.CyMath.Vector3 Max;

		public Brivelin.CyMath.Vector3 Start;

		public Brivelin.CyMath.Vector3 End;

		public Segment3 Next;

		public Segment3()
		{
		}

		/// <summary>
		/// Min and Max are rebuilt as new vectors from the componentwise minimum and maximum of
		/// Start and End, so this must run again after either end changes. Example: Start (1,5,2)
		/// and End (3,0,2) give Min (1,0,2) and Max (3,5,2).
		/// </summary>
		public void UpdateBounds()
		{
			this.Min = new Brivelin.CyMath.Vector3(System.Math.Min(this.Start.x, this.End.x), System.Math.Min(this.Start.y, this.End.y), System.Math.Min(this.Start.z, this.End.z));
			this.Max = new Brivelin.CyMath.Vector3(System.Math.Max(this.Start.x, this.End.x), System.Math.Max(this.Start.y, this.End.y), System.Math.Max(this.Start.z, this.End.z));
		}
	}

	internal struct IndexedValue
	{
		public int Index;

		public double Value;

		public IndexedValue(int index, double value)
		{
			this.Index = index;
			this.Value = value;
		}
	}

	/// <summary>
	/// Pairs a 2D point with its position before sorting, so the shell sorts can record the
	/// permutation.
	/// </summary>
	internal class SortEntry
	{
		public int Index;

		public Brivelin.CyMath.Vector2 Point;

		public SortEntry(Brivelin.CyMath.Vector2 point, int index)
		{
			this.Index = index;
			this.Point = new Brivelin.CyMath.Vector2(point);
		}

		/// <summary>
		/// Writes into this entry's own Point instead of taking source's reference; the swap
		/// through a temporary entry in the sorts relies on entries never sharing a Point.
		/// </summary>
		public void CopyFrom(SortEntry source)
		{
			this.Index = source.Index;
			this.Point.CopyValuesFrom(source.Point);
		}
	}

	/// <summary>
	/// Typed wrapper over ArrayList: values are boxed, lookups compare by Equals so doubles must
	/// match exactly, and RemoveItem removes only the first match.
	/// </summary>
	internal class DoubleList : System.Collections.ArrayList
	{
		public DoubleList(int capacity)
			: base(capacity)
		{
		}

		public virtual void InsertItem(int index, double value)
		{
			base.Insert(index, value);
		}

		public virtual void AddItem(double value)
		{
			int _i = base.Add(value);
		}

		public virtual int IndexOfItem(double value)
		{
			return base.IndexOf(value);
		}

		public virtual bool ContainsItem(double value)
		{
			return base.Contains(value);
		}

		public virtual void RemoveItem(double value)
		{
			base.Remove(value);
		}

		public new double this[int index]
		{
			get
			{
				return ((double)(base[index]));
			}
			set
			{
				base[index] = value;
			}
		}
	}

	internal class IndexList : System.Collections.ArrayList
	{
		public IndexList(int capacity)
			: base(capacity)
		{
		}

		public virtual void InsertItem(int index, int value)
		{
			base.Insert(index, value);
		}

		public virtual void AddItem(int value)
		{
			int _i = base.Add(value);
		}

		public virtual int IndexOfItem(int value)
		{
			return base.IndexOf(value);
		}

		public virtual bool ContainsItem(int value)
		{
			return base.Contains(value);
		}

		public virtual void RemoveItem(int value)
		{
			base.Remove(value);
		}

		public new int this[int index]
		{
			get
			{
				return ((int)(base[index]));
			}
			set
			{
				base[index] = value;
			}
		}
	}

	internal class FaceList : System.Collections.ArrayList
	{
		public FaceList(int capacity)
			: base(capacity)
		{
		}

		public virtual void InsertItem(int index, Face value)
		{
			base.Insert(index, value);
		}

		public virtual void AddItem(Face value)
		{
			int _i = base.Add(value);
		}

		public virtual int IndexOfItem(Face value)
		{
			return base.IndexOf(value);
		}

		public virtual bool ContainsItem(Face value)
		{
			return base.Contains(value);
		}

		public virtual void RemoveItem(Face value)
		{
			base.Remove(value);
		}

		public new Face this[int index]
		{
			get
			{
				return ((Face)(base[index]));
			}
			set
			{
				base[index] = value;
			}
		}
	}

	/// <summary>
	/// Face of three or four vertices whose coordinates live in the owning HiddenLine's coordinate
	/// arrays; Plane stays null until ComputePlane succeeds.
	/// </summary>
	internal class Face
	{
		public object Tag;

		public int Index;

		public Brivelin.CyMath.HiddenLine.Tools.hPlane Plane;

		public VertexIndex[] Vertices;

		public Brivelin.CyMath.HiddenLine.HiddenLine Owner;

		/// <summary>
		/// Only 3 or 4 vertices are accepted, and any other count throws. The Vertices slots start
		/// as null and must be filled before any coordinate access.
		/// </summary>
		public Face(Brivelin.CyMath.HiddenLine.HiddenLine owner, int vertexCount)
		{
			if (vertexCount != 3)
			{
				if (vertexCount != 4)
				{
					throw new System.Exception(A.QW.L(3334));
				}
			}
			this.Owner = owner;
			this.Vertices = new VertexIndex[vertexCount];
		}

		public Face(Face source)
		{
			Face.Copy(this, source);
		}

		/// <summary>
		/// Deep-copies the plane and each VertexIndex but shares Owner, so the copy reads the same
		/// coordinate arrays. When source has no plane, target keeps whatever Plane it held, which
		/// is null for the copy constructor.
		/// </summary>
		public static void Copy(Face target, Face source)
		{
			target.Tag = source.Tag;
			target.Index = source.Index;
			if (source.Plane != null)
			{
				target.Plane = new Brivelin.CyMath.HiddenLine.Tools.hPlane(source.Plane);
			}
			target.Vertices = new VertexIndex[source.Vertices.Length];
			for (int _i = 0; _i < source.Vertices.Length; _i++)
			{
				target.Vertices[_i] = new VertexIndex(source.Vertices[_i]);
			}
			target.Owner = source.Owner;
		}

		public Brivelin.CyMath.Vector3 GetVertex(int index)
		{
			return new Brivelin.CyMath.Vector3(this.Owner.xCoordinates[this.Vertices[index].X], this.Owner.yCoordinates[this.Vertices[index].Y], this.Owner.zCoordinates[this.Vertices[index].Z]);
		}

		public double GetX(int index)
		{
			return this.Owner.xCoordinates[this.Vertices[index].X];
		}

		public double GetY(int index)
		{
			return this.Owner.yCoordinates[this.Vertices[index].Y];
		}

		public double GetZ(int index)
		{
			return this.Owner.zCoordinates[this.Vertices[index].Z];
		}

		public void ComputePlane()
		{
			try
			{
				Brivelin.CyMath.Vector3 _v1, _v2;
				// A triangle uses the two edges leaving vertex 1; a quad uses its diagonals 0-2
				// and 1-3, which lie in the face when it is planar.
				if (this.Vertices.Length == 3)
				{
					_v1 = new Brivelin.CyMath.Vector3(this.Owner.xCoordinates[this.Vertices[2].X] - this.Owner.xCoordinates[this.Vertices[1].X], this.Owner.yCoordinates[this.Vertices[2].Y] - this.Owner.yCoordinates[this.Vertices[1].Y], this.Owner.zCoordinates[this.Vertices[2].Z] - this.Owner.zCoordinates[this.Vertices[1].Z]);
					_v2 = new Brivelin.CyMath.Vector3(this.Owner.xCoordinates[this.Vertices[0].X] - this.Owner.xCoordinates[this.Vertices[1].X], this.Owner.yCoordinates[this.Vertices[0].Y] - this.Owner.yCoordinates[this.Vertices[1].Y], this.Owner.zCoordinates[this.Vertices[0].Z] - this.Owner.zCoordinates[this.Vertices[1].Z]);
				}
				else
				{
					_v1 = new Brivelin.CyMath.Vector3(this.Owner.xCoordinates[this.Vertices[2].X] - this.Owner.xCoordinates[this.Vertices[0].X], this.Owner.yCoordinates[this.Vertices[2].Y] - this.Owner.yCoordinates[this.Vertices[0].Y], this.Owner.zCoordinates[this.Vertices[2].Z] - this.Owner.zCoordinates[this.Vertices[0].Z]);
					_v2 = new Brivelin.CyMath.Vector3(this.Owner.xCoordinates[this.Vertices[3].X] - this.Owner.xCoordinates[this.Vertices[1].X], this.Owner.yCoordinates[this.Vertices[3].Y] - this.Owner.yCoordinates[this.Vertices[1].Y], this.Owner.zCoordinates[this.Vertices[3].Z] - this.Owner.zCoordinates[this.Vertices[1].Z]);
				}
				Brivelin.CyMath.Vector3 _r1 = Brivelin.CyMath.Vector3.CrossProduct(_v1, _v2);
				double _mod = _r1.Length;
				// Collinear or coincident vertices give a near-zero cross product, and the face
				// then gets no plane.
				if (_mod < this.Owner.tolerance)
				{
					this.Plane = null;
					return;
				}
				Brivelin.CyMath.Vector3 _p1 = this.GetVertex(1);
				// Divides by the length to get a unit normal n and sets D = -n·p, so n·p + D = 0
				// holds for vertex 1. Example: for vertices (0,0,0), (1,0,0) and (0,1,0), _v1 =
				// (-1,1,0) and _v2 = (-1,0,0); their cross product has length 1, giving the plane
				// z = 0 with D = 0.
				this.Plane = new Brivelin.CyMath.HiddenLine.Tools.hPlane(_r1 / _mod, -Brivelin.CyMath.Vector3.DotProduct(_r1, _p1) / _mod);
			}
			catch (System.Exception _ex)
			{
				Brivelin.PrilaZo.Logging.Log(this, A.QW.L(3311), _ex.Message, Brivelin.PrilaZo.LoggingType.Error);
				this.Plane = null;
			}
		}
	}

	/// <summary>
	/// Axis-aligned box of one face plus the owner's direction indices of its sides; Next chains
	/// boxes into a singly linked list.
	/// </summary>
	internal class FaceBounds
	{
		public Brivelin.CyMath.HiddenLine.HiddenLine Owner;

		public int FaceIndex;

		public Brivelin.CyMath.Vector3 Min = new Brivelin.CyMath.Vector3();

		public Brivelin.CyMath.Vector3 Max = new Brivelin.CyMath.Vector3();

		public int[] EdgeIndices;

		public FaceBounds Next;

		public FaceBounds(Brivelin.CyMath.HiddenLine.HiddenLine owner, int faceIndex)
		{
			this.Owner = owner;
			this.FaceIndex = faceIndex;
			this.ComputeBounds();
			this.AddEdges();
		}

		private void ComputeBounds()
		{
			Face _fPtr = this.Owner.faceList[this.FaceIndex];
			this.Min.x = this.Max.x = _fPtr.GetX(0);
			this.Min.y = this.Max.y = _fPtr.GetY(0);
			this.Min.z = this.Max.z = _fPtr.GetZ(0);
			for (int _i = 1; _i < _fPtr.Vertices.Length; _i++)
			{
				this.Min.x = System.Math.Min(this.Min.x, _fPtr.GetX(_i));
				this.Min.y = System.Math.Min(this.Min.y, _fPtr.GetY(_i));
				this.Min.z = System.Math.Min(this.Min.z, _fPtr.GetZ(_i));
				this.Max.x = System.Math.Max(this.Max.x, _fPtr.GetX(_i));
				this.Max.y = System.Math.Max(this.Max.y, _fPtr.GetY(_i));
				this.Max.z = System.Math.Max(this.Max.z, _fPtr.GetZ(_i));
			}
		}

		private void AddEdges()
		{
			Face _ePtr = this.Owner.faceList[this.FaceIndex];
			this.EdgeIndices = new int[_ePtr.Vertices.Length];
			for (int _j = 0; _j < _ePtr.Vertices.Length; _j++)
			{
				// Edge j runs from vertex j to the next vertex and wraps to 0, so a quad yields
				// edges 0-1, 1-2, 2-3 and 3-0.
				int _o1 = _j + 1;
				if (_o1 >= _ePtr.Vertices.Length)
				{
					_o1 = 0;
				}
				// Records where the edge will land in the owner's edge list before AddDirection is called.
				// This assumes AddDirection appends exactly one item.
				this.EdgeIndices[_j] = this.Owner.directions.Count;
				if (!this.Owner.AddDirection(_ePtr.GetVertex(_j), _ePtr.GetVertex(_o1)))
				{
					throw new System.Exception(A.QW.L(3443));
				}
			}
		}
	}

	/// <summary>
	/// Separate indices into the owner's x, y and z coordinate arrays, so a vertex can take each
	/// axis from a different slot.
	/// </summary>
	internal class VertexIndex
	{
		public int X;

		public int Y;

		public int Z;

		public VertexIndex(int index)
		{
			this.X = this.Y = this.Z = index;
		}

		public VertexIndex(int x, int y, int z)
		{
			this.X = x;
			this.Y = y;
			this.Z = z;
		}

		public VertexIndex(VertexIndex source)
		{
			VertexIndex.Copy(this, source);
		}

		public static void Copy(VertexIndex target, VertexIndex source)
		{
			target.X = source.X;
			target.Y = source.Y;
			target.Z = source.Z;
		}
	}
	#endregion
}

namespace Brivelin.CyMath.HiddenLine.Tools
{
	/// <summary>
	/// Collects the visible segments of one group and turns them into 2D polylines; m_points and
	/// m_edges are null until BuildPoints runs, and SortPoints replaces both lists.
	/// </summary>
	public class hVisSegGroup
	{
		#region [Private Fields]

		private HiddenLine m_parent;

		internal Internal.VisSegList Segments;

		private Vector2List m_points;

		private Internal.Edge2List m_edges;

		#endregion
		#region [Constructors]

		public hVisSegGroup(HiddenLine parent)
		{
			m_parent = parent;
			Segments = new Internal.VisSegList(10);
		}
		#endregion
		#region [Public Methods]
		/// <summary>
		/// The as-cast stores null when iSeg is not an Internal.VisSeg.
		/// </summary>
		public void Add(IVisSeg iSeg)
		{
			Segments.AddItem(iSeg as Internal.VisSeg);
		}

		/// <summary>
		/// Sorting method specialized for sorting [X] section of values....
		/// Vector2 coordinates, their indexes and sorting permutation
		/// </summary>
		/// <param name="permutation">new position of each point</param>
		/// <param name="groups">start indexes of the groups of equal x</param>
		private bool SortByX(out int[] permutation, out IntegerList groups)
		{
			// Fails on an empty point list, which also keeps SortPoints from reading m_points[0].
			permutation = null; groups = null;
			int _count = m_points.Count;
			if (_count < 1)
				return false;

			permutation = new int[_count];
			groups = new IntegerList(10);

			int i, j, k, d;
			Internal.SortEntry _tmp = new Internal.SortEntry(new Vector2(), 0);
			Internal.SortEntry[] _t = new Internal.SortEntry[_count];
			for (i = 0; i < _count; i++)
				_t[i] = new Internal.SortEntry(m_points[i], i);
			// Shell sort on x with gaps halving from count/2 down to 1; it is not stable, so equal
			// x values may change relative order.
			for (d = _count / 2; d > 0; d /= 2)
				for (i = d; i < _count; ++i)
					for (j = i - d; j >= 0 && _t[j].Point.x > _t[j + d].Point.x; j -= d)
					{
						_tmp.CopyFrom(_t[j]);
						_t[j].CopyFrom(_t[j + d]);
						_t[j + d].CopyFrom(_tmp);
					}

			double _xtest;
			_xtest = _t[0].Point.x;
			// groups receives the start index of each x run and, at the end, count as an end
			// marker. Example: x values 0, 0.0000002 and 5 with depthTolerance 0.001 give groups
			// [0, 2, 3], and the first two points both get x = 0.
			j = 0; k = groups.Add(0);
			for (i = 0; i < _count; i++)
			{
				m_points[i].CopyValuesFrom(_t[i].Point);
				permutation[_t[i].Index] = i;
				// A new group starts when x moves more than depthTolerance away from the first x of the
				// current group. Each point is then snapped to that x, so equal x values compare
				// exactly later.
				if (System.Math.Abs(_xtest - _t[i].Point.x) > m_parent.depthTolerance)
				{
					_xtest = _t[i].Point.x;
					int _tmpk = groups.Add(i);
				}
				m_points[i].x = _xtest;
			}
			int _v = groups.Add(_count);
			_t = null;
			return true;
		}

		/// <summary>
		/// sorting method specialized for sorting [Y] section of values....
		/// Vector2 coordinates, their indexes and sorting permutation
		/// </summary>
		/// <param name="start">first index of the section</param>
		/// <param name="end">index after the section</param>
		/// <param name="points">points to sort</param>
		/// <param name="permutation">new position of each point</param>
		private bool SortByY(int start, int end, ref Vector2List points, ref int[] permutation)
		{
			try
			{
				int _count = end - start;
				if (_count < 1)
					return true;
				int i, j, k, d;
				Internal.SortEntry _tmp = new Internal.SortEntry(new Vector2(), 0);
				Internal.SortEntry[] _t = new Internal.SortEntry[_count];
				for (i = 0; i < _count; i++)
					_t[i] = new Internal.SortEntry(m_points[start + i], i);
				for (d = _count / 2; d > 0; d /= 2)
					for (i = d; i < _count; ++i)
						for (j = i - d; j >= 0 && _t[j].Point.y > _t[j + d].Point.y; j -= d)
						{
							_tmp.CopyFrom(_t[j]);
							_t[j].CopyFrom(_t[j + d]);
							_t[j + d].CopyFrom(_tmp);
						}

				double _testy = _t[0].Point.y;

				j = 0;
				for (i = 0; i < _count; i++)
				{
					points[start + i].CopyValuesFrom(_t[i].Point);
					permutation[start + _t[i].Index] = start + i; // remembering the sorting permutation
					// y values are snapped to the first y of the current run, as in SortByX, but
					// no run boundaries are recorded here.
					if (System.Math.Abs(_testy - _t[i].Point.y) > m_parent.depthTolerance)
					{
						_testy = _t[i].Point.y;
					}
					points[start + i].y = _testy;
					permutation[start + _t[i].Index] = start + i; // remembering the sorting permutation
				}
				_t = null;
				return true;
			}
			catch { return false; }
		}

		/// <summary>
		/// Renumbers in two passes: the x permutation is applied to edge ends, then each x group is
		/// sorted by y and that permutation is applied too. Both sorts rewrite m_points in place,
		/// so each permutation must reach the edges right after its sort.
		/// </summary>
		private bool SortPoints()
		{
			int[] _K = null;
			IntegerList _lm = null;
			if (!SortByX(out _K, out _lm))
				return false;

			int i, j;

			// do the permutation on segment extremes' indexes
			i = 0;
			while (i < m_edges.Count)
			{
				Internal.Edge2 _e = m_edges[i];
				_e.Start = _K[_e.Start];
				_e.End = _K[_e.End];
				i++;
			}

			// Reset to identity so that _K next holds only the y-sort mapping, from positions
			// after the x sort to positions after the y sort.
			for (i = 0; i < _K.Length; i++)
				_K[i] = i;

			// that was for X sorting - now repeat for Y on each group
			i = 0;
			while (i < _lm.Count - 1)
			{
				if (!SortByY(_lm[i], _lm[i + 1], ref m_points, ref _K))
					return false;
				i++;
			}

			// apply the Y permutation to segment extremes' indexes
			for (i = 0; i < m_edges.Count; i++)
			{
				Internal.Edge2 _e = m_edges[i];
				_e.Start = _K[_e.Start];
				_e.End = _K[_e.End];
			}
			_lm = null;

			// remove adjacent identical points
			i = 0; _K[i] = 0;
			// _K now maps each sorted index to its index in the merged list; a point is kept only
			// when it differs from the last kept point by more than depthTolerance in x or y.
			Vector2 _test = new Vector2(m_points[0]);
			Vector2List _tmp = new Vector2List();
			int _tmps = _tmp.Add(m_points[0]);
			for (int _c = 1; _c < m_points.Count; _c++)
			{
				if (System.Math.Abs(m_points[_c].x - _test.x) > m_parent.depthTolerance ||
					System.Math.Abs(m_points[_c].y - _test.y) > m_parent.depthTolerance)
				{
					_tmp.Add(m_points[_c]);
					_test.CopyValuesFrom(m_points[_c]);
					i++;
				}
				_K[_c] = i;
			}

			m_points = _tmp;

			// and change pointers on segments accordingly - remove also zero length segments
			Internal.Edge2List _dm = new Internal.Edge2List(10);
			foreach (Internal.Edge2 _e in m_edges)
			{
				int j1 = _K[_e.Start];
				int j2 = _K[_e.End];
				// Example: with sorted points (0,0), (0,0.0000001) and (1,0) and a tolerance of
				// 0.001, _K is [0, 0, 1]; edge 0-1 collapses and is dropped, and edge 1-2 becomes
				// 0-1. Kept edges always hold the smaller index in Start.
				if (j1 != j2)
				{
					if (j1 > j2)
						_dm.AddItem(new Internal.Edge2(j2, j1));
					else
						_dm.AddItem(new Internal.Edge2(j1, j2));
				}
			}
			m_edges = _dm;
			return true;
		}

		/// <summary>
		/// Each segment adds two new points and one edge joining them, so a shared end appears
		/// twice until SortPoints merges it; with no segments this returns false.
		/// </summary>
		internal bool BuildPoints()
		{
			m_points = new Vector2List();
			m_edges = new Internal.Edge2List(10);
			// first collect points
			foreach (Internal.VisSeg _s in Segments)
			{
				// Points are shifted by the owner's coordinateOrigin offset and take the segment's Source as
				// their tag. That tag later becomes the polyline's HiddenTag.
				int _i = m_points.Add(new Vector2(_s.Start.x + m_parent.coordinateOrigin.x, _s.Start.y + m_parent.coordinateOrigin.y, (object)_s.Source));
				int _j = m_points.Add(new Vector2(_s.End.x + m_parent.coordinateOrigin.x, _s.End.y + m_parent.coordinateOrigin.y, (object)_s.Source));
				m_edges.AddItem(new Internal.Edge2(m_points.Count - 2, m_points.Count - 1));
			}

			// then sort them
			return SortPoints();
		}

		/// <summary>
		/// Walks one chain of edges starting with from-to, writing point indices into path and
		/// removing each edge from the rows of both its ends. It recurses into the first remaining
		/// neighbour of to, so the recursion depth grows with the chain length.
		/// </summary>
		private void TracePolyLine(int from, int to, ref int[][] adjacency, ref int[] counts, ref int length, ref int[] path)
		{
			int i, j, k;

			// the first call stores both points; a following point that keeps
			// the current direction (within tolerance) replaces the last point,
			// any other point is appended
			if (length == 0) // I'm at the first point of the visibility polyline
			{
				path[length++] = from;
				path[length++] = to;
			}
			else // I already have at least one point
			{
				// the current visibility line direction
				Vector2 _ss = m_points[path[length - 1]] - m_points[path[length - 2]];
				// normalize to 0/1 or -1/0 for safety
				double _mod = System.Math.Abs(_ss.x) + System.Math.Abs(_ss.y);
				_ss /= _mod;

				// the new segment direction (from last point)
				Vector2 _ee = m_points[to] - m_points[path[length - 1]];
				// normalize to 0/1 or -1/0 for safety
				_mod = System.Math.Abs(_ee.x) + System.Math.Abs(_ee.y);
				// Example: path (0,0)-(1,0) and a next point (2,0) give _ss = _ee = (1,0), cross 0
				// and dot 1, so (2,0) replaces (1,0); a next point (2,1) then gives _ee = (0,1)
				// and cross 1, so it is appended when tolerance is below 1.
				_ee /= _mod;

				// their vector product
				if (System.Math.Abs(_ss.x * _ee.y - _ss.y * _ee.x) <= m_parent.tolerance &&
					_ss.x * _ee.x + _ss.y * _ee.y > m_parent.tolerance)
				{
					// replace the last point
					path[length - 1] = to;
				}
				else
				{
					// add the current point
					path[length++] = to;
				}
			}

			// remove the segment from the segments list
			i = 0;
			// Deletes to from the row of from by shifting later entries left; the modulo copies
			// entry 0 into the last slot, which falls outside the row once counts[from] is
			// decremented.
			for (; i < counts[from]; i++)
			{
				if (adjacency[from][i] == to)
				{
					j = i;
					for (; j < counts[from]; j++)
					{
						k = (j + 1) % counts[from];
						adjacency[from][j] = adjacency[from][k];
					}
					break;
				}
			}
			counts[from]--;

			i = 0;
			for (; i < counts[to]; i++)
			{
				if (adjacency[to][i] == from)
				{
					j = i;
					for (; j < counts[to]; j++)
					{
						k = (j + 1) % counts[to];
						adjacency[to][j] = adjacency[to][k];
					}
					break;
				}
			}
			counts[to]--;

			// Tracing goes on only while to still has unused edges, so a chain ends at a point of
			// degree one or once every edge there is used. Shifting keeps rows ascending, so at a
			// junction the chain takes the smallest remaining neighbour.
			if (counts[to] > 0)
				// continue with other segments attached to the same point
				this.TracePolyLine(to, adjacency[to][0], ref adjacency, ref counts, ref length, ref path);
		}

		/// <summary>
		/// Returns null when BuildPoints fails or any exception occurs; an exception is also shown
		/// in a message box.
		/// </summary>
		public Poly2List FindPolyLines()
		{
			try
			{
				//build internal segment representation
				if (!BuildPoints())
					return null;

				// This first pass counts each point's degree only to size the adjacency rows; the
				// counts are then reset and reused as fill levels.
				int[] _count = new int[m_points.Count];
				int _i = 0;
				foreach (Internal.Edge2 _seg in m_edges)
				{
					_count[_seg.Start]++;
					_count[_seg.End]++;
				}

				// I created index sorted ordering of segments...
				int _max = 1;
				_i = 0;
				while (_i < _count.Length)
				{
					_max = System.Math.Max(_max, _count[_i]);
					_i++;
				}

				int[][] _segments = new int[m_points.Count][];
				_i = 0;
				while (_i < m_points.Count)
				{
					_segments[_i] = new int[_max];
					_count[_i] = 0;
					_i++;
				}

				_i = 0;
				while (_i < m_edges.Count)
				{
					int v1 = m_edges[_i].Start;
					int v2 = m_edges[_i].End;

					// first connect v2 to v1
					bool _toAdd = true;
					int j = 0;
					// Inserts v2 into the row of v1 in ascending order; a neighbour already
					// present is skipped, so duplicate edges are stored once.
					for (; j < _count[v1]; j++)
					{
						if (v2 == _segments[v1][j])
						{ _toAdd = false; break; }
						if (v2 < _segments[v1][j] && _toAdd)
						{
							_count[v1]++;
							int k = _count[v1] - 1;
							while (k > j)
							{
								_segments[v1][k] = _segments[v1][k - 1];
								k--;
							}
							_segments[v1][j] = v2; _toAdd = false;
							break;
						}
					}
					if (_toAdd)
						_segments[v1][_count[v1]++] = v2;

					// and then v1 to v2
					_toAdd = true; j = 0;
					for (; j < _count[v2]; j++)
					{
						if (v1 == _segments[v2][j])
						{ _toAdd = false; break; }
						if (v1 < _segments[v2][j] && _toAdd)
						{
							_count[v2]++;
							int k = _count[v2] - 1;
							while (k > j)
							{
								_segments[v2][k] = _segments[v2][k - 1];
								k--;
							}
							_segments[v2][j] = v1; _toAdd = false;
							break;
						}
					}
					if (_toAdd)
						_segments[v2][_count[v2]++] = v1;
					_i++;
				}

				// A chain of m edges visits at most m + 1 points, so this path buffer fits even
				// one chain that uses every edge.
				int[] _Hmap = new int[m_edges.Count + 1];

				Poly2List _polys = new Poly2List();

				_i = 0;
				while (_i < m_points.Count)
				{
					// Each trace removes at least one edge from point _i, so this loop ends once
					// all of its edges are used.
					while (_count[_i] > 0)
					{
						int _kf = 0;
						this.TracePolyLine(_i, _segments[_i][0], ref _segments, ref _count, ref _kf, ref _Hmap);

						if (_kf > 1)
						{
							hPolyLine _polyGeo = new hPolyLine(m_points[_i].Tag);
							for (int k = 0; k < _kf; k++)
							{
								int _tmp = _polyGeo.Points.Add(new Vector2(m_points[_Hmap[k]]));
							}
							int _tmp1 = _polys.Add(_polyGeo);
						}
					}
					_i++;
				}
				return _polys;
			}
			catch (Exception _ex)
			{
				System.Windows.Forms.DialogResult _rr = System.Windows.Forms.MessageBox.Show(_ex.Message + A.QW.L(3304) + _ex.StackTrace);
			}
			return null;
		}

		#endregion
	}
}

namespace Brivelin.CyMath.HiddenLine.Internal
{
	internal class VisSegGroupList : System.Collections.ArrayList
	{
		public VisSegGroupList(int capacity)
			: base(capacity)
		{
		}

		/// <summary>
		/// Returns the first group whose first segment's Source is the same object as tag; both
		/// operands are typed object, so == compares references and a boxed value matches only the
		/// same box. Groups without segments are skipped, and null means no match.
		/// </summary>
		public Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup FindByTag(object tag)
		{
			foreach (Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup _s in this)
			{
				if (_s.Segments.Count > 0)
					if (tag == (_s.Segments[0] as VisSeg).Source)
						return _s;
			}
			return null;
		}

		public virtual void InsertItem(int index, Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup value)
		{
			base.Insert(index, value);
		}

		public virtual void AddItem(Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup value)
		{
			base.Add(value);
		}

		public virtual int IndexOfItem(Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup value)
		{
			return base.IndexOf(value);
		}

		public virtual bool ContainsItem(Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup value)
		{
			return base.Contains(value);
		}

		public virtual void RemoveItem(Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup obj)
		{
			base.Remove(obj);
		}

		public new Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup this[int index]
		{
			get
			{
				return ((Brivelin.CyMath.HiddenLine.Tools.hVisSegGroup)(base[index]));
			}
			set
			{
				base[index] = value;
			}
		}
	}
}
