/*
 * Holds the planar mesh data used for splitting and refining. Nodes are joined by directed
 * MeshEdges, which form loops in MeshElements (triangles or quads); an edge's Twin is the reversed
 * edge of the adjacent element. Refine bisects an element and its neighbour across a shared edge
 * at its midpoint, then rebuilds Twin links among all affected edges by matching reversed
 * endpoints. Split instead cuts an element along one side: cut edges are sorted along that side,
 * extended to its ends, and turned into Poly2 outlines that become new elements sharing corner
 * nodes. Edge Length is a cached field read by direction, parameter and bisection code, so it must
 * be refreshed after nodes move.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace A
{
    /// <summary>
    /// Pairs a Line2 with the mesh edges collected for it; Group stays -1 until assigned.
    /// </summary>
    internal class SplitLine
    {
        public Line2 Line;

        public int Kind;

        public double Offset;

        public double Length;

        public List<MeshEdge> Edges = new List<MeshEdge>();

        public int Group = -1;

        public object Owner;

        public SplitLine(Line2 line, int kind, double offset, double length, object owner)
        {
            this.Line = line;
            Kind = kind;
            Offset = offset;
            this.Length = length;
            Owner = owner;
        }

        /// <summary>
        /// The Line is cloned, but the new Edges list holds the same MeshEdge objects as the
        /// source, so changing an edge through either copy changes both.
        /// </summary>
        public SplitLine(SplitLine other)
        {
            this.Line = (other.Line.Clone() as Line2);
            Kind = other.Kind;
            Offset = other.Offset;
            Length = other.Length;
            Group = other.Group;
            Owner = other.Owner;
            Edges.AddRange(other.Edges);
        }
    }

    /// <summary>
    /// Directed edge from Start to End. Node indexer positions 1 and 2 are used as x and y, as
    /// GetParameter(Vector2) pairs them with point.x and point.y. Element is the element whose
    /// indexer last stored this edge. Twin is the reversed edge of the adjacent element, or null on
    /// a boundary or after bisection.
    /// </summary>
    internal class MeshEdge
    {
        public MeshNode Start;

        public MeshNode End;

        public MeshElement Element = null;

        public MeshEdge Twin = null;

        /// <summary>
        /// Cached; GetDirection, ExtendToEdge, the bisect methods and OverlapsOpposite read it
        /// without recomputing, so call UpdateLength, UpdateEdgeLengths or Transform after nodes
        /// move.
        /// </summary>
        public double Length = 0.0;

        public MeshEdge Link1 = null;

        public MeshEdge Link2 = null;

        /// <summary>
        /// Calls AddEdge on both nodes, including for the temporary edges ExtendToEdge builds.
        /// </summary>
        public MeshEdge(MeshNode start, MeshNode end, double length)
        {
            Start = start;
            End = end;
            Length = length;
            Start.AddEdge(this);
            End.AddEdge(this);
        }

        /// <summary>
        /// Moves both nodes in place, then recomputes Length from their planar components so it
        /// matches the moved geometry.
        /// </summary>
        public void Transform(Matrix4 matrix)
		{
			this.Start.Transform(matrix);
			this.End.Transform(matrix);
			double dx = this.End[1] - this.Start[1];
			double dy = this.End[2] - this.Start[2];
			this.Length = Math.Sqrt(dx * dx + dy * dy);
		}

		/// <summary>
		/// True when this edge is the opposite half of the argument: its Start matches the other's
		/// End and its End the other's Start. LinkTwins pairs twins with the tolerance overload.
		/// </summary>
		public bool IsReverseOf(MeshEdge edge)
		{
			return this.Start.IsSameAs(edge.End) && this.End.IsSameAs(edge.Start);
		}

		public bool IsReverseOf(MeshEdge edge, double tolerance)
		{
			return this.Start.IsNear(edge.End, tolerance) && this.End.IsNear(edge.Start, tolerance);
		}

		/// <summary>
		/// Detects a collinear overlap of edges running in opposite directions. Edges shorter than
		/// 1e-8 are rejected first because GetDirection divides by Length. The unit directions must
		/// then be antiparallel, with a dot product within 1e-5 of -1, before the segment overlap
		/// test runs.
		/// </summary>
		public bool OverlapsOpposite(MeshEdge edge)
		{
			bool result;
			if (this.Length < 1E-08 || edge.Length < 1E-08)
			{
				result = false;
			}
			else
			{
				Vector2 direction = this.GetDirection();
				Vector2 otherDirection = edge.GetDirection();
				if (Math.Abs(direction.DotProduct(otherDirection) + 1.0) > 1E-05)
				{
					result = false;
				}
				else
				{
					Vector2 start = this.Start.ToVector2();
					Vector2 end = this.End.ToVector2();
					Vector2 otherStart = edge.Start.ToVector2();
					Vector2 otherEnd = edge.End.ToVector2();
					result = Vector2.OverlapingTwoLines(start, end, otherStart, otherEnd, 1E-05, -0.0001);
				}
			}
			return result;
		}

		/// <summary>
		/// Direction is not checked here: a segment overlap, or endpoints matching in either order,
		/// is enough. IndexOf falls back on this when Equals finds no match.
		/// </summary>
		public bool Overlaps(MeshEdge edge)
		{
			Vector2 start = this.Start.ToVector2();
			Vector2 end = this.End.ToVector2();
			Vector2 otherStart = edge.Start.ToVector2();
			Vector2 otherEnd = edge.End.ToVector2();
			bool result;
			if (Vector2.OverlapingTwoLines(start, end, otherStart, otherEnd, 1E-05, -0.0001))
			{
				result = true;
			}
			else
			{
				if (start.NearEqual(otherStart) && end.NearEqual(otherEnd))
				{
					result = true;
				}
				else
				{
					result = (start.NearEqual(otherEnd) && end.NearEqual(otherStart));
				}
			}
			return result;
		}

		/// <summary>
		/// Projection parameter on the edge's line: 0 at Start, 1 at End, outside [0,1] beyond the
		/// ends. For Start (0,0), End (4,0) and node (1,3): (4*1 + 0*3) / 16 = 0.25. Callers
		/// multiply by Length to get a distance along the edge, here 1. A degenerate edge returns
		/// 1e30.
		/// </summary>
		public double GetParameter(MeshNode node)
		{
			Vector2 vector = this.GetVector();
			double lengthSquared = vector.DotProduct(vector);
			double result;
			if (lengthSquared < 1E-08)
			{
				result = 1E+30;
			}
			else
			{
				Vector2 rhs = new Vector2(node[1] - this.Start[1], node[2] - this.Start[2]);
				result = vector.DotProduct(rhs) / lengthSquared;
			}
			return result;
		}

		public double GetParameter(Vector2 point)
		{
			Vector2 vector = this.GetVector();
			double lengthSquared = vector.DotProduct(vector);
			double result;
			if (lengthSquared < 1E-08)
			{
				result = 1E+30;
			}
			else
			{
				Vector2 rhs = new Vector2(point.x - this.Start[1], point.y - this.Start[2]);
				result = vector.DotProduct(rhs) / lengthSquared;
			}
			return result;
		}

		/// <summary>
		/// Distance from the edge's line, signed by the 2D cross product and positive to the left
		/// of Start→End. For (0,0)→(2,0) and node (1,3): (2*3 - 0*1) / 2 = 3. When both edge
		/// components are below 1e-5, the unsigned distance to Start is returned.
		/// </summary>
		public double GetSignedDistance(MeshNode node)
		{
			double dx = this.End[1] - this.Start[1];
			double dy = this.End[2] - this.Start[2];
			double px = node[1] - this.Start[1];
			double py = node[2] - this.Start[2];
			double result;
			if (Util.Abs(dx) < 1E-05 && Util.Abs(dy) < 1E-05)
			{
				result = Util.Sqrt(px * px + py * py);
			}
			else
			{
				result = (dx * py - dy * px) / Util.Sqrt(dx * dx + dy * dy);
			}
			return result;
		}

		/// <summary>
		/// Distance to the point SounderPoint returns, given only when the reported parameter lies
		/// within about [0,1]. A node projecting past either end yields 0, as does an edge with a
		/// null end, so GetMaxDistance never picks such an edge as farthest.
		/// </summary>
		public double GetDistance(MeshNode node)
		{
			double result;
			if (this.Start == null || this.End == null)
			{
				result = 0.0;
			}
			else
			{
				Vector2 pointPos = node.ToVector2();
				Vector2 pointPos2 = this.Start.ToVector2();
				Vector2 pointPos3 = this.End.ToVector2();
				double parameter = 0.0;
				Vector2 foot = Vector2.SounderPoint(pointPos, pointPos2, pointPos3, ref parameter);
				if (parameter > -1E-08 && parameter < 1.00000001)
				{
					result = pointPos.GetDistanceTo(foot);
				}
				else
				{
					result = 0.0;
				}
			}
			return result;
		}

		public Vector2 GetVector()
		{
			return new Vector2(this.End[1] - this.Start[1], this.End[2] - this.Start[2]);
		}

		/// <summary>
		/// Divides by the cached Length, so a zero or stale Length gives infinite or wrong
		/// components.
		/// </summary>
		public Vector2 GetDirection()
		{
			return new Vector2((this.End[1] - this.Start[1]) / this.Length, (this.End[2] - this.Start[2]) / this.Length);
		}

		/// <summary>
		/// Any exception from DistanceTo, such as from a null Start or End, is swallowed and the
		/// old Length kept.
		/// </summary>
		public void UpdateLength()
		{
			try
			{
				this.Length = this.Start.DistanceTo(this.End);
			}
			catch
			{
			}
		}
	}

	/// <summary>
	/// A face bounded by its Edges array in loop order, each edge's Start being a corner. IndexU
	/// and IndexV place it in a MeshZone cell grid. Slots must be filled through the indexer, which
	/// sets each edge's Element back-reference that Refine reads.
	/// </summary>
	internal class MeshElement
	{
		public bool Enabled = true;

		public int IndexV = -1;

		public int IndexU = -1;

		public object Owner;

		public object Tag;

		public bool Fixed = false;

		public MeshEdge[] Edges;

		public bool Marked = false;

		public List<Poly2Ex> Polygons;

		public double Area = 0.0;

		public double Value = 0.0;

		public int Level = 0;

		public MeshEdge this[int index]
		{
			get
			{
				return this.Edges[index];
			}
			set
			{
				value.Element = this;
				this.Edges[index] = value;
			}
		}

		public MeshElement(object owner, MeshEdge edge0, MeshEdge edge1, MeshEdge edge2)
		{
			this.Owner = owner;
			this.Allocate(3);
			this[0] = edge0;
			this[1] = edge1;
			this[2] = edge2;
		}

		public MeshElement(object owner, MeshEdge edge0, MeshEdge edge1, MeshEdge edge2, MeshEdge edge3)
		{
			this.Owner = owner;
			this.Allocate(4);
			this[0] = edge0;
			this[1] = edge1;
			this[2] = edge2;
			this[3] = edge3;
		}

		/// <summary>
		/// Leaves every slot null; Split fills them through the indexer right after.
		/// </summary>
		public MeshElement(object owner, int edgeCount)
		{
			this.Owner = owner;
			this.Allocate(edgeCount);
		}

		/// <summary>
		/// Largest absolute GetSignedDistance of each other edge's End from the given edge's line;
		/// the given edge is skipped by Equals.
		/// </summary>
		public double GetMaxDistance(MeshEdge edge)
		{
			double max = 0.0;
			MeshEdge[] array = this.Edges;
			for (int i = 0; i < array.Length; i++)
			{
				MeshEdge current = array[i];
				if (!current.Equals(edge))
				{
					max = Math.Max(max, Math.Abs(edge.GetSignedDistance(current.End)));
				}
			}
			return max;
		}

		/// <summary>
		/// end selects the node: 1 for Start, 2 for End, and any other value throws. Returns the
		/// largest segment distance from that node to the other edges and sets farthest to that
		/// edge. farthest stays null when the node is null or every distance is 0.
		/// </summary>
		public double GetMaxDistance(MeshEdge edge, int end, out MeshEdge farthest)
		{
			farthest = null;
			double max = 0.0;
			MeshNode node;
			if (end == 1)
			{
				node = edge.Start;
			}
			else
			{
				if (end != 2)
				{
					throw new Exception(TF.L(31499));
				}
				node = edge.End;
			}
			double result;
			if (node == null)
			{
				result = 0.0;
			}
			else
			{
				MeshEdge[] array = this.Edges;
				for (int i = 0; i < array.Length; i++)
				{
					MeshEdge current = array[i];
					if (!current.Equals(edge))
					{
						double distance = Math.Abs(current.GetDistance(node));
						if (distance > max)
						{
							farthest = current;
							max = distance;
						}
					}
				}
				result = max;
			}
			return result;
		}

		/// <summary>
		/// Negative indices are ignored. With a MeshZone owner, indices must also be below
		/// CellCount(0) and CellCount(1); an out-of-range pair is dropped silently and the old
		/// indices stay.
		/// </summary>
		public void SetIndex(int indexU, int indexV)
		{
			if (indexU >= 0 && indexV >= 0)
			{
				MeshZone mesh = this.Owner as MeshZone;
				if (mesh == null || (indexU < mesh.CellCount(0) && indexV < mesh.CellCount(1)))
				{
					this.IndexU = indexU;
					this.IndexV = indexV;
				}
			}
		}

		/// <summary>
		/// Same checks as the two-argument overload; with register set and a MeshZone owner, the
		/// cell is also passed to MarkCell.
		/// </summary>
		public void SetIndex(int indexU, int indexV, bool register)
		{
			if (indexU >= 0 && indexV >= 0)
			{
				MeshZone mesh = this.Owner as MeshZone;
				if (mesh == null || (indexU < mesh.CellCount(0) && indexV < mesh.CellCount(1)))
				{
					this.IndexU = indexU;
					this.IndexV = indexV;
					if (register)
					{
						MeshZone ownerMesh = this.Owner as MeshZone;
						if (ownerMesh != null)
						{
							ownerMesh.MarkCell(indexU, indexV);
						}
					}
				}
			}
		}

		private void Allocate(int edgeCount)
		{
			this.Edges = new MeshEdge[edgeCount];
		}

		/// <summary>
		/// The Edges array itself is shared, not copied, so indexer writes through either element
		/// land in the same array. Area, Value, Level, Tag and Polygons are not copied.
		/// </summary>
		public void CopyFrom(MeshElement other)
		{
			this.Edges = other.Edges;
			this.Owner = other.Owner;
			this.Fixed = other.Fixed;
			this.Marked = other.Marked;
			this.Enabled = other.Enabled;
			this.IndexU = other.IndexU;
			this.IndexV = other.IndexV;
		}

		/// <summary>
		/// One point per edge Start, each tagged with its edge. Edges shorter than 1e-8 are
		/// skipped, so the outline can have fewer points than edges; SplitQuad checks for exactly
		/// four.
		/// </summary>
		public Poly2 ToPolygon()
		{
			Poly2 poly = new Poly2();
			MeshEdge[] array = this.Edges;
			for (int i = 0; i < array.Length; i++)
			{
				MeshEdge edge = array[i];
				if (edge.Length >= 1E-08)
				{
					Vector2 vector = new Vector2(edge.Start[1], edge.Start[2]);
					vector.Tag = edge;
					poly.AddPoint(vector);
				}
			}
			poly.Closed = true;
			return poly;
		}

		/// <summary>
		/// Unlike MeshEdge.UpdateLength, exceptions from DistanceTo propagate here.
		/// </summary>
		public void UpdateEdgeLengths()
		{
			MeshEdge[] array = this.Edges;
			for (int i = 0; i < array.Length; i++)
			{
				MeshEdge edge = array[i];
				edge.Length = edge.Start.DistanceTo(edge.End);
			}
		}

		/// <summary>
		/// Shoelace sum over the edge Starts, positive for a counterclockwise loop; fewer than
		/// three edges give 0. For the square (0,0),(1,0),(1,1),(0,1) the only non-zero term is
		/// (1-0)*(1+1) = 2, so the area is 1. Area is not updated.
		/// </summary>
		public double GetSignedArea()
		{
			int count = this.Edges.Length;
			double result;
			if (count < 3)
			{
				result = 0.0;
			}
			else
			{
				double sum = (this.Edges[count - 1].Start.X - this.Edges[0].Start.X) * (this.Edges[count - 1].Start.Y + this.Edges[0].Start.Y);
				for (int i = 0; i < count - 1; i++)
				{
					sum += (this.Edges[i].Start.X - this.Edges[i + 1].Start.X) * (this.Edges[i].Start.Y + this.Edges[i + 1].Start.Y);
				}
				result = 0.5 * sum;
			}
			return result;
		}

		/// <summary>
		/// Reads the Area field, which this method does not compute, so it must be set first. A
		/// triangle gives the altitude to its longest side, 2A/L; other loops give A/L. Area 6 with
		/// longest side 5 gives 2.4.
		/// </summary>
		public double GetHeight()
		{
			double result;
			if (this.Edges.Length < 3)
			{
				result = 0.0;
			}
			else
			{
				MeshEdge longest = this.Edges[0];
				for (int i = 1; i < this.Edges.Length; i++)
				{
					if (this.Edges[i].Length > longest.Length)
					{
						longest = this.Edges[i];
					}
				}
				if (this.Edges.Length == 3)
				{
					result = 2.0 * this.Area / longest.Length;
				}
				else
				{
					result = this.Area / longest.Length;
				}
			}
			return result;
		}

		/// <summary>
		/// Uses the area passed in rather than Area; fewer than three edges count as elongated. The
		/// triangle above has ratio 5 / 2.4 ≈ 2.08, elongated for minRatio 2 but not 3. An area of
		/// 0 with a non-zero longest side gives an infinite ratio.
		/// </summary>
		public bool IsElongated(double minRatio, double area)
		{
			bool result;
			if (this.Edges.Length < 3)
			{
				result = true;
			}
			else
			{
				MeshEdge longest = this.Edges[0];
				for (int i = 1; i < this.Edges.Length; i++)
				{
					if (this.Edges[i].Length > longest.Length)
					{
						longest = this.Edges[i];
					}
				}
				if (this.Edges.Length == 3)
				{
					double height = 2.0 * area / longest.Length;
					result = (longest.Length / height >= minRatio);
				}
				else
				{
					double height = area / longest.Length;
					result = (longest.Length / height >= minRatio);
				}
			}
			return result;
		}

		/// <summary>
		/// Requires a MeshZone owner; any other owner makes the cast null and the call throws.
		/// </summary>
		public int GetIndex()
		{
			return (this.Owner as MeshZone).CellIndex(this.IndexU, this.IndexV);
		}

		/// <summary>
		/// Cuts this element along one side using a non-empty cutEdges. SortByParameter reorders
		/// the caller's list in place, but the extended list from ExtendToEdge replaces only the
		/// local variable. Triangles become centroid fans and quads recursive subdivisions; other
		/// edge counts give an empty result. Each polygon becomes an unmarked element with the same
		/// owner and a registered cell index. This element is left unchanged.
		/// </summary>
		public List<MeshElement> Split(MeshEdge edge, List<MeshEdge> cutEdges)
		{
			double[] parameters = MeshElement.GetParameters(edge, cutEdges);
			MeshElement.SortByParameter(cutEdges, parameters);
			MeshElement.ExtendToEdge(edge, ref cutEdges);
			List<MeshElement> list = new List<MeshElement>();
			List<Poly2> polygons = new List<Poly2>();
			if (this.Edges.Length == 3)
			{
				this.SplitTriangle(edge, cutEdges, polygons);
			}
			else
			{
				if (this.Edges.Length == 4)
				{
					this.SplitQuad(edge, cutEdges, polygons);
				}
			}
			// Corner nodes are reused by FindNode so that new edges share the existing MeshNode objects
			// instead of duplicating them.
			MeshNode node0 = this.Edges[0].Start;
			MeshNode node1 = this.Edges[1].Start;
			MeshNode node2 = this.Edges[2].Start;
			MeshNode node3 = null;
			if (this.Edges.Length > 3)
			{
				node3 = this.Edges[3].Start;
			}
			foreach (Poly2 poly in polygons)
			{
				MeshElement element = new MeshElement(this.Owner, poly.Points.Count);
				element.Marked = false;
				element.SetIndex(this.IndexU, this.IndexV, true);
				for (int i = 0; i < poly.Points.Count; i++)
				{
					// Wraps the last point to the first so the edges close the loop.
					int next = (i + 1) % poly.Points.Count;
					element[i] = this.CreateEdge(node0, node1, node2, node3, poly.Points[i], poly.Points[next]);
				}
				list.Add(element);
			}
			return list;
		}

		/// <summary>
		/// Triangles are always reported convex. For each run of three edges, the cross products at
		/// the two consecutive turns are compared; opposite signs beyond 1e-8 mean the loop turns
		/// both ways.
		/// </summary>
		private bool IsConcave
		{
			get
			{
				bool result;
				if (this.Edges.Length < 4)
				{
					result = false;
				}
				else
				{
					int count = this.Edges.Length;
					for (int i = 0; i < count; i++)
					{
						int next = (i + 1) % count;
						int afterNext = (i + 2) % count;
						double dx1 = this.Edges[i].End.X - this.Edges[i].Start.X;
						double dy1 = this.Edges[i].End.Y - this.Edges[i].Start.Y;
						double dx2 = this.Edges[next].End.X - this.Edges[next].Start.X;
						double dy2 = this.Edges[next].End.Y - this.Edges[next].Start.Y;
						double dx3 = this.Edges[afterNext].End.X - this.Edges[afterNext].Start.X;
						double dy3 = this.Edges[afterNext].End.Y - this.Edges[afterNext].Start.Y;
						double cross1 = dx1 * dy2 - dy1 * dx2;
						double cross2 = dx2 * dy3 - dy2 * dx3;
						if (cross1 < -1E-08 && cross2 > 1E-08)
						{
							result = true;
							return result;
						}
						if (cross2 < -1E-08 && cross1 > 1E-08)
						{
							result = true;
							return result;
						}
					}
					result = false;
				}
				return result;
			}
		}

		/// <summary>
		/// Bisects the edge's element, and the neighbour across edge.Twin, at the edge midpoint.
		/// Nothing happens once created and touched together exceed 20000, or when either element
		/// is Fixed or concave. New elements go to created; new and reshaped ones go to touched.
		/// edge.Element must be set.
		/// </summary>
		public static void Refine(MeshEdge edge, List<MeshElement> created, List<MeshElement> touched)
		{
			if (created.Count + touched.Count <= 20000)
			{
				List<MeshElement> ownParts = new List<MeshElement>();
				List<MeshElement> neighbourParts = new List<MeshElement>();
				MeshElement element = edge.Element;
				if (!element.Fixed)
				{
					MeshElement neighbour = null;
					if (edge.Twin != null)
					{
						neighbour = edge.Twin.Element;
					}
					if (!element.IsConcave)
					{
						if (neighbour == null || !neighbour.IsConcave)
						{
							if (neighbour == null || !neighbour.Fixed)
							{
								// Collect the twins of the other sides first; they belong to outer
								// neighbours, and bisection clears every Twin on the split
								// elements, so these are needed to reconnect them.
								List<MeshEdge> edges = new List<MeshEdge>();
								MeshEdge[] array = element.Edges;
								for (int i = 0; i < array.Length; i++)
								{
									MeshEdge current = array[i];
									if (!current.Equals(edge) && current.Twin != null && !edges.Contains(current.Twin))
									{
										edges.Add(current.Twin);
									}
								}
								if (neighbour != null)
								{
									MeshEdge[] array2 = neighbour.Edges;
									for (int i = 0; i < array2.Length; i++)
									{
										MeshEdge current = array2[i];
										if (!current.Equals(edge.Twin) && current.Twin != null && !edges.Contains(current.Twin))
										{
											edges.Add(current.Twin);
										}
									}
								}
								// When set, the neighbour is twin.Element, so both elements bisect
								// the same shared side.
								MeshEdge twin = edge.Twin;
								element.Bisect(edge, ownParts);
								if (twin != null)
								{
									neighbour.Bisect(twin, neighbourParts);
								}
								created.AddRange(ownParts);
								created.AddRange(neighbourParts);
								// The reshaped originals join the lists so their replacement edges
								// are relinked too.
								ownParts.Add(element);
								if (neighbour != null)
								{
									neighbourParts.Add(neighbour);
								}
								using (List<MeshElement>.Enumerator enumerator = ownParts.GetEnumerator())
								{
									while (enumerator.MoveNext())
									{
										MeshEdge[] partEdges = enumerator.Current.Edges;
										for (int j = 0; j < partEdges.Length; j++)
										{
											MeshEdge partEdge = partEdges[j];
											if (!edges.Contains(partEdge))
											{
												edges.Add(partEdge);
											}
										}
									}
								}
								using (List<MeshElement>.Enumerator enumerator = neighbourParts.GetEnumerator())
								{
									while (enumerator.MoveNext())
									{
										MeshEdge[] partEdges = enumerator.Current.Edges;
										for (int j = 0; j < partEdges.Length; j++)
										{
											MeshEdge partEdge = partEdges[j];
											if (!edges.Contains(partEdge))
											{
												edges.Add(partEdge);
											}
										}
									}
								}
								MeshElement.LinkTwins(edges);
								touched.AddRange(ownParts);
								touched.AddRange(neighbourParts);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Compares every pair, O(n²), and links both ways whenever one edge is the reverse of
		/// another within 1e-7; a later match overwrites an earlier link.
		/// </summary>
		private static void LinkTwins(List<MeshEdge> edges)
		{
			using (List<MeshEdge>.Enumerator enumerator = edges.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					MeshEdge edge = enumerator.Current;
					foreach (MeshEdge current in edges)
					{
						MeshEdge other = current;
						if (edge.IsReverseOf(other, 1E-07))
						{
							edge.Twin = other;
							other.Twin = edge;
						}
					}
				}
			}
		}

		/// <summary>
		/// Fixed elements and loops of other than three or four edges are left unchanged and add
		/// nothing to created.
		/// </summary>
		private void Bisect(MeshEdge edge, List<MeshElement> created)
		{
			if (!this.Fixed)
			{
				if (this.Edges.Length == 3)
				{
					this.BisectTriangle(edge, created);
				}
				else
				{
					if (this.Edges.Length == 4)
					{
						this.BisectQuad(edge, created);
					}
				}
			}
		}

		/// <summary>
		/// Splits at the midpoint m of the side found by IndexOf. This element becomes (node0, m,
		/// node2) and a new element (m, node1, node2) is added with the same Marked, cell, Value
		/// and the raised Level. For (0,0),(2,0),(0,2) split on the first side, m is (1,0). Half
		/// lengths come from edge.Length, so it must be current. All six Twins are cleared for
		/// Refine to relink.
		/// </summary>
		private void BisectTriangle(MeshEdge edge, List<MeshElement> created)
		{
			int index = this.IndexOf(edge);
			if (index >= 0)
			{
				MeshEdge edge0 = this.Edges[index];
				MeshEdge edge1 = this.Edges[(index + 1) % 3];
				MeshEdge edge2 = this.Edges[(index + 2) % 3];
				MeshNode node0 = edge0.Start;
				MeshNode node1 = edge1.Start;
				MeshNode node2 = edge2.Start;
				MeshNode middle = this.CreateNode(0.5 * (node0.X + node1.X), 0.5 * (node0.Y + node1.Y));
				this.Edges = new MeshEdge[3];
				this[0] = new MeshEdge(node0, middle, 0.5 * edge.Length);
				this[1] = new MeshEdge(middle, node2, middle.DistanceTo(node2));
				this[2] = new MeshEdge(node2, node0, node2.DistanceTo(node0));
				this.Level++;
				MeshEdge newEdge0 = new MeshEdge(middle, node1, 0.5 * edge.Length);
				MeshEdge newEdge1 = new MeshEdge(node1, node2, node1.DistanceTo(node2));
				MeshEdge newEdge2 = new MeshEdge(node2, middle, node2.DistanceTo(middle));
				MeshElement element = new MeshElement(this.Owner, newEdge0, newEdge1, newEdge2);
				element.Marked = this.Marked;
				element.SetIndex(this.IndexU, this.IndexV, true);
				element.Value = this.Value;
				element.Level = this.Level;
				created.Add(element);
				this.Edges[0].Twin = null;
				this.Edges[1].Twin = null;
				this.Edges[2].Twin = null;
				element.Edges[0].Twin = null;
				element.Edges[1].Twin = null;
				element.Edges[2].Twin = null;
			}
		}

		/// <summary>
		/// New nodes go through the owner's OwnerMesh when there is one, so they can be shared or
		/// registered there; otherwise a standalone MeshNode is created.
		/// </summary>
		private MeshNode CreateNode(double x, double y)
		{
			MeshZone mesh = this.Owner as MeshZone;
			MeshNode result;
			if (mesh == null)
			{
				result = new MeshNode(x, y);
			}
			else
			{
				if (mesh.OwnerMesh == null)
				{
					result = new MeshNode(x, y);
				}
				else
				{
					result = mesh.OwnerMesh.GetOrAddNode(new MeshNode(x, y));
				}
			}
			return result;
		}

		/// <summary>
		/// Fans the quad from the side midpoint m into three triangles: this element becomes
		/// (node0, m, node3), and (m, node1, node2) and (m, node2, node3) are added, so the element
		/// turns into a triangle. Twins are cleared except that the second triangle's node3→m edge
		/// points at this element's m→node3 edge; the reverse link and the link between the two new
		/// triangles are left to LinkTwins.
		/// </summary>
		private void BisectQuad(MeshEdge edge, List<MeshElement> created)
		{
			int index = this.IndexOf(edge);
			if (index >= 0)
			{
				MeshEdge edge0 = this.Edges[index];
				MeshEdge edge1 = this.Edges[(index + 1) % 4];
				MeshEdge edge2 = this.Edges[(index + 2) % 4];
				MeshEdge edge3 = this.Edges[(index + 3) % 4];
				MeshNode node0 = edge0.Start;
				MeshNode node1 = edge1.Start;
				MeshNode node2 = edge2.Start;
				MeshNode node3 = edge3.Start;
				MeshNode middle = this.CreateNode(0.5 * (node0.X + node1.X), 0.5 * (node0.Y + node1.Y));
				this.Edges = new MeshEdge[3];
				this[0] = new MeshEdge(node0, middle, 0.5 * edge.Length);
				this[1] = new MeshEdge(middle, node3, middle.DistanceTo(node3));
				this[2] = new MeshEdge(node3, node0, node3.DistanceTo(node0));
				this.Level++;
				MeshEdge newEdge0 = new MeshEdge(middle, node1, 0.5 * edge.Length);
				MeshEdge newEdge1 = new MeshEdge(node1, node2, node1.DistanceTo(node2));
				MeshEdge newEdge2 = new MeshEdge(node2, middle, node2.DistanceTo(middle));
				MeshElement first = new MeshElement(this.Owner, newEdge0, newEdge1, newEdge2);
				first.Marked = this.Marked;
				first.SetIndex(this.IndexU, this.IndexV, true);
				first.Value = this.Value;
				first.Level = this.Level;
				created.Add(first);
				newEdge0 = new MeshEdge(middle, node2, middle.DistanceTo(node2));
				newEdge1 = new MeshEdge(node2, node3, node2.DistanceTo(node3));
				newEdge2 = new MeshEdge(node3, middle, node3.DistanceTo(middle));
				MeshElement second = new MeshElement(this.Owner, newEdge0, newEdge1, newEdge2);
				second.Marked = this.Marked;
				second.SetIndex(this.IndexU, this.IndexV, true);
				second.Value = this.Value;
				second.Level = this.Level;
				created.Add(second);
				this.Edges[0].Twin = null;
				this.Edges[1].Twin = null;
				this.Edges[2].Twin = null;
				first.Edges[0].Twin = null;
				first.Edges[1].Twin = null;
				first.Edges[2].Twin = null;
				second.Edges[0].Twin = null;
				second.Edges[1].Twin = null;
				second.Edges[2].Twin = this.Edges[1];
			}
		}

		/// <summary>
		/// Makes the sorted cut chain reach both ends of edge, using the offsets along edge of the
		/// first cut's End and the last cut's Start. A first cut whose End lies before edge.Start
		/// is replaced by one from its Start to the start point; one ending past 2e-8 gets a
		/// leading edge from its End back to that point. The far end follows the same rules against
		/// edge.Length. For edge (0,0)→(10,0) and a first cut ending at (2,0), startOffset is 2, so
		/// (2,0)→(0,0) is prepended.
		/// </summary>
		private static void ExtendToEdge(MeshEdge edge, ref List<MeshEdge> cutEdges)
		{
			double startOffset = edge.GetParameter(cutEdges[0].End) * edge.Length;
			double endOffset = edge.GetParameter(cutEdges[cutEdges.Count - 1].Start) * edge.Length;
			if (Math.Abs(startOffset) > 1E-08 || Math.Abs(endOffset) > 1E-08)
			{
				double tolerance = 2E-08;
				MeshEdge leading = null;
				MeshEdge trailing = null;
				MeshEdge firstReplacement = null;
				MeshEdge lastReplacement = null;
				Vector2 direction = edge.GetDirection();
				Vector2 origin = edge.Start.ToVector2();
				int count = cutEdges.Count;
				if (startOffset < -1E-08)
				{
					startOffset = 0.0;
					Vector2 point = origin;
					// These are new node objects, not the element's corners; CreateEdge later
					// matches corners by position.
					MeshNode node = new MeshNode(point.x, point.y);
					MeshNode first = new MeshNode(cutEdges[0].Start[1], cutEdges[0].Start[2]);
					firstReplacement = new MeshEdge(first, node, first.DistanceTo(node));
				}
				if (startOffset > tolerance)
				{
					Vector2 point = origin;
					MeshNode node = new MeshNode(point.x, point.y);
					MeshNode first = new MeshNode(cutEdges[0].End[1], cutEdges[0].End[2]);
					leading = new MeshEdge(first, node, first.DistanceTo(node));
				}
				if (endOffset > edge.Length + 1E-08)
				{
					endOffset = edge.Length;
					Vector2 lastPoint = cutEdges[count - 1].End.ToVector2();
					Vector2 edgePoint = origin + direction * endOffset;
					MeshNode lastNode = new MeshNode(lastPoint.x, lastPoint.y);
					MeshNode edgeNode = new MeshNode(edgePoint.x, edgePoint.y);
					lastReplacement = new MeshEdge(edgeNode, lastNode, edgeNode.DistanceTo(lastNode));
				}
				if (endOffset < edge.Length - tolerance)
				{
					Vector2 lastPoint = cutEdges[count - 1].Start.ToVector2();
					Vector2 edgePoint = origin + direction * edge.Length;
					MeshNode lastNode = new MeshNode(lastPoint.x, lastPoint.y);
					MeshNode edgeNode = new MeshNode(edgePoint.x, edgePoint.y);
					trailing = new MeshEdge(edgeNode, lastNode, edgeNode.DistanceTo(lastNode));
				}
				List<MeshEdge> list = new List<MeshEdge>();
				if (leading != null)
				{
					list.Add(leading);
				}
				// A single cut edge with both replacements keeps only the start one.
				for (int i = 0; i < count; i++)
				{
					if (i == 0 && firstReplacement != null)
					{
						list.Add(firstReplacement);
					}
					else
					{
						if (i == count - 1 && lastReplacement != null)
						{
							list.Add(lastReplacement);
						}
						else
						{
							list.Add(cutEdges[i]);
						}
					}
				}
				if (trailing != null)
				{
					list.Add(trailing);
				}
				cutEdges = list;
			}
		}

		/// <summary>
		/// Fans the triangle around its centroid. point1 and point2 are the split side's end
		/// corners and point3 the opposite one; two fixed triangles cover the other sides. Each cut
		/// adds a triangle from its stretch of the split side to the centroid, clamped to point1 or
		/// point2 when it lies beyond them. The first cut can add one from point1 to its End, and
		/// the last one from its Start to point2 when it stops over 1e-4 short. The side must be
		/// found by IndexOf.
		/// </summary>
		private void SplitTriangle(MeshEdge edge, List<MeshEdge> cutEdges, List<Poly2> result)
		{
			int index = this.IndexOf(edge);
			Poly2 poly = this.ToPolygon();
			int first = index;
			int second = (index + 1) % 3;
			int third = (index + 2) % 3;
			Vector2 point1 = poly.Points[first];
			Vector2 point2 = poly.Points[second];
			Vector2 point3 = poly.Points[third];
			Vector2 centroid = poly.GetCentroid();
			Poly2 part = new Poly2();
			part.Points.Add(point2);
			part.Points.Add(point3);
			part.Points.Add(centroid);
			result.Add(part);
			part = new Poly2();
			part.Points.Add(point3);
			part.Points.Add(point1);
			part.Points.Add(centroid);
			result.Add(part);
			double startOffset = edge.GetParameter(point1) * edge.Length;
			double endOffset = edge.GetParameter(point2) * edge.Length;
			Vector2 to = null;
			Vector2 from = null;
			double tolerance = 0.0001;
			int position = 1;
			using (List<MeshEdge>.Enumerator enumerator = cutEdges.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					MeshEdge current = enumerator.Current;
					Poly2 piece = new Poly2();
					double currentStart = edge.GetParameter(current.Start) * edge.Length;
					double currentEnd = edge.GetParameter(current.End) * edge.Length;
					if (position == 1)
					{
						if (currentEnd > tolerance)
						{
							piece = new Poly2();
							from = point1;
							if (currentStart > endOffset)
							{
								to = point2;
							}
							else
							{
								to = current.End.ToVector2();
							}
							piece.Points.Add(from);
							piece.Points.Add(to);
							piece.Points.Add(centroid);
							result.Add(piece);
						}
					}
					piece = new Poly2();
					if (currentEnd < startOffset)
					{
						from = point1;
					}
					else
					{
						from = current.End.ToVector2();
					}
					if (currentStart > endOffset)
					{
						to = point2;
					}
					else
					{
						to = current.Start.ToVector2();
					}
					piece.Points.Add(from);
					piece.Points.Add(to);
					piece.Points.Add(centroid);
					result.Add(piece);
					if (position == cutEdges.Count && currentStart < edge.Length - tolerance)
					{
						piece = new Poly2();
						to = point2;
						from = current.Start.ToVector2();
						piece.Points.Add(from);
						piece.Points.Add(to);
						piece.Points.Add(centroid);
						result.Add(piece);
					}
					position++;
				}
			}
		}

		/// <summary>
		/// Splits at a point on the side from corner to corner+1 into a quad (p1, split, centroid,
		/// p4), a quad (split, p2, p3, centroid) and a triangle (p4, centroid, p3). Both quads keep
		/// a piece of the original side at index 0, so SplitQuadRecursive can subdivide them again
		/// with corner 0.
		/// </summary>
		private List<Poly2> SplitQuadAt(int corner, Vector2 point, Poly2 poly)
		{
			List<Poly2> list = new List<Poly2>();
			int index1 = corner;
			int index2 = (corner + 1) % 4;
			int index3 = (corner + 2) % 4;
			int index4 = (corner + 3) % 4;
			Vector2 point1 = poly.Points[index1];
			Vector2 point2 = poly.Points[index2];
			Vector2 point3 = poly.Points[index3];
			Vector2 point4 = poly.Points[index4];
			Vector2 splitPoint = point;
			Vector2 centroid = poly.GetCentroid();
			Poly2 part = new Poly2();
			part.Points.Add(point1);
			part.Points.Add(splitPoint);
			part.Points.Add(centroid);
			part.Points.Add(point4);
			list.Add(part);
			part = new Poly2();
			part.Points.Add(splitPoint);
			part.Points.Add(point2);
			part.Points.Add(point3);
			part.Points.Add(centroid);
			list.Add(part);
			part = new Poly2();
			part.Points.Add(point4);
			part.Points.Add(centroid);
			part.Points.Add(point3);
			list.Add(part);
			return list;
		}

		/// <summary>
		/// Splits the quad at the End of cutEdges[middle] and recurses into the quad holding each
		/// half; a half of one cut is not split further. On side 2 an odd middle is raised by one
		/// when another cut follows: with 3 cuts middle goes from 1 to 2. A recursive result
		/// replaces its parent quad with its first polygon and appends the rest.
		/// </summary>
		private void SplitQuadRecursive(int side, int corner, List<MeshEdge> cutEdges, Poly2 poly, List<Poly2> result)
		{
			int middle = cutEdges.Count / 2;
			if (side == 2)
			{
				int remainder = middle % 2;
				if (remainder != 0)
				{
					if (middle < cutEdges.Count - 1)
					{
						middle += remainder;
					}
				}
			}
			Vector2 point = cutEdges[middle].End.ToVector2();
			List<Poly2> parts = this.SplitQuadAt(corner, point, poly);
			List<Poly2> extra = new List<Poly2>();
			if (middle > 1)
			{
				List<MeshEdge> firstHalf = new List<MeshEdge>();
				for (int i = 0; i < middle; i++)
				{
					firstHalf.Add(cutEdges[i]);
				}
				Poly2 firstPart = parts[0].Clone() as Poly2;
				List<Poly2> firstResult = new List<Poly2>();
				this.SplitQuadRecursive(1, 0, firstHalf, firstPart, firstResult);
				// SplitQuadAt always returns three polygons, so this holds whenever the recursion
				// ran.
				if (firstResult.Count > 2)
				{
					parts[0] = firstResult[0];
					for (int j = 1; j < firstResult.Count; j++)
					{
						extra.Add(firstResult[j]);
					}
				}
			}
			if (cutEdges.Count - middle > 1)
			{
				List<MeshEdge> secondHalf = new List<MeshEdge>();
				for (int k = middle; k < cutEdges.Count; k++)
				{
					secondHalf.Add(cutEdges[k]);
				}
				Poly2 secondPart = parts[1].Clone() as Poly2;
				List<Poly2> secondResult = new List<Poly2>();
				this.SplitQuadRecursive(2, 0, secondHalf, secondPart, secondResult);
				if (secondResult.Count > 2)
				{
					parts[1] = secondResult[0];
					for (int l = 1; l < secondResult.Count; l++)
					{
						extra.Add(secondResult[l]);
					}
				}
			}
			result.AddRange(parts);
			result.AddRange(extra);
		}

		/// <summary>
		/// Only an outline with exactly four points is split; otherwise no polygons are produced
		/// and Split returns an empty list.
		/// </summary>
		private void SplitQuad(MeshEdge edge, List<MeshEdge> cutEdges, List<Poly2> result)
		{
			int index = this.IndexOf(edge);
			Poly2 poly = this.ToPolygon();
			if (poly.Points.Count == 4)
			{
				this.SplitQuadRecursive(0, index, cutEdges, poly, result);
			}
		}

		private MeshEdge CreateEdge(MeshNode node0, MeshNode node1, MeshNode node2, MeshNode node3, Vector2 start, Vector2 end)
		{
			MeshNode startNode = this.FindNode(node0, node1, node2, node3, start);
			MeshNode endNode = this.FindNode(node0, node1, node2, node3, end);
			return new MeshEdge(startNode, endNode, startNode.DistanceTo(endNode));
		}

		/// <summary>
		/// Corners are matched first, node3 being null for triangles, so new elements share corners
		/// with each other and the parent. Any other point comes from the owner's GetNode, which
		/// needs a MeshZone owner.
		/// </summary>
		private MeshNode FindNode(MeshNode node0, MeshNode node1, MeshNode node2, MeshNode node3, Vector2 point)
		{
			MeshNode result;
			if (node0.IsAt(point))
			{
				result = node0;
			}
			else
			{
				if (node1.IsAt(point))
				{
					result = node1;
				}
				else
				{
					if (node2.IsAt(point))
					{
						result = node2;
					}
					else
					{
						if (node3 != null && node3.IsAt(point))
						{
							result = node3;
						}
						else
						{
							result = (this.Owner as MeshZone).GetNode(point);
						}
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Looks for the same edge by Equals first, then for any side that Overlaps it even when it
		/// is a different object; -1 when nothing matches.
		/// </summary>
		private int IndexOf(MeshEdge edge)
		{
			for (int i = 0; i < this.Edges.Length; i++)
			{
				if (this.Edges[i].Equals(edge))
				{
					return i;
				}
			}
			for (int j = 0; j < this.Edges.Length; j++)
			{
				if (this.Edges[j].Overlaps(edge))
				{
					return j;
				}
			}
			return -1;
		}

		/// <summary>
		/// Shell sort with gaps n/2, n/4, down to 1, ascending by parameter; each swap moves an
		/// edge and its parameter together so the two stay paired. Equal parameters may change
		/// order. For 5 edges the gaps are 2 and 1.
		/// </summary>
		private static void SortByParameter(List<MeshEdge> edges, double[] parameters)
		{
			int count = edges.Count;
			for (int gap = count / 2; gap > 0; gap /= 2)
			{
				for (int j = gap; j < count; j++)
				{
					int current = j - gap;
					while (current >= 0 && parameters[current] > parameters[current + gap])
					{
						int index = current + gap;
						MeshEdge value = edges[current];
						edges[current] = edges[index];
						edges[index] = value;
						double parameter = parameters[current];
						parameters[current] = parameters[index];
						parameters[index] = parameter;
						current -= gap;
					}
				}
			}
		}

		/// <summary>
		/// Parameter of each cut's Start along edge, in list order; a degenerate edge gives 1e30
		/// for every entry.
		/// </summary>
		private static double[] GetParameters(MeshEdge edge, List<MeshEdge> cutEdges)
		{
			double[] array = new double[cutEdges.Count];
			for (int i = 0; i < cutEdges.Count; i++)
			{
				double parameter = edge.GetParameter(cutEdges[i].Start);
				array[i] = parameter;
			}
			return array;
		}
	}

	/// <summary>
	/// First returns null for an empty group, while the indexer throws for an out-of-range index.
	/// </summary>
	internal class ElementGroup
	{
		public List<MeshElement> Elements = new List<MeshElement>();

		public MeshElement First
		{
			get
			{
				MeshElement result;
				if (this.Elements.Count < 1)
				{
					result = null;
				}
				else
				{
					result = this.Elements[0];
				}
				return result;
			}
		}

		public MeshElement this[int index]
		{
			get
			{
				return this.Elements[index];
			}
		}

		public int Count
		{
			get
			{
				return this.Elements.Count;
			}
		}

		/// <summary>
		/// True only for exactly one element whose Marked flag is set.
		/// </summary>
		public bool IsSingleMarked
		{
			get
			{
				return this.Elements.Count == 1 && this.Elements[0].Marked;
			}
		}

		public ElementGroup()
		{
		}

		public ElementGroup(MeshElement element)
		{
			this.Elements.Add(element);
		}

		public void Add(MeshElement element)
		{
			this.Elements.Add(element);
		}
	}
}
