/*
 * Removes hidden edges from a set of triangles. AddTriangle stores each corner in three per-axis
 * lists and adds a face with edge and opacity flags. Compute then snaps and sorts each axis so
 * that faces refer to sorted indices, builds face planes, and sweeps the faces in groups of equal
 * x. In each group, flagged edges become 3D segments that opaque faces clip, and segments the
 * sweep has passed are emitted as visible. The remaining segments become 2D polylines, either
 * through the two events when both are attached or by grouping by source. Compaction must come
 * before the sweep, because the sweep's sorts and tests compare indices.
 */
using System;
using System.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.HiddenLine.Tools;
using Brivelin.PrilaZo;
using A;
using Brivelin.CyMath.HiddenLine.Internal;
using DoubleList = Brivelin.CyMath.Collections.DoubleList;

namespace Brivelin.CyMath.HiddenLine
{
	/// <summary>
	/// An instance holds the state for one computation: AddTriangle fills the lists, Compute
	/// consumes them, and Compute calls Clear once a result is built.
	/// </summary>
	public class HiddenLine
	{
		/// <summary>
		/// Classifies where a line crosses a face edge: at the edge's start corner, at its end
		/// corner, strictly between them, or not within the edge at all.
		/// </summary>
		internal enum IntersectionKind
		{
			None = 0,
			AtStart = 1,
			AtEnd = 2,
			Inside = 3
		}

		/// <summary>
		/// When both handlers are attached, BuildPolyLines calls this once for every visible
		/// segment before any tag query is made.
		/// </summary>
		public delegate void OnCreatePolyLinesDelegate(HiddenLine sender, IVisSeg seg);

		/// <summary>
		/// Asked for the polylines belonging to a segment's Source; a null result adds nothing.
		/// </summary>
		public delegate Poly2List OnGetPolyLinesFromTagDelegate(HiddenLine sender, object tag);

		internal const int at = 1;

		internal const int au = 2;

		internal const int av = 4;

		internal const int aw = 4;

		internal const int az = 8;

		internal const int ba = 16;

		internal const int bb = 10;

		private const double BaseTolerance = 0.0001;

		private const double BaseUpperLimit = 0.9999;

		private const double BaseEpsilon = 1E-08;

		private const double BaseDepthTolerance = 0.01;

		/// <summary>
		/// Holds the length of each coordinate list as AddTriangle leaves it. It keeps that value
		/// through compaction, so it sizes every index map even after another axis list has shrunk.
		/// </summary>
		private int vertexCount;

		/// <summary>
		/// Linked list of faces from earlier x groups that can still hide segments. RetireFinished
		/// drops faces that lie left of the sweep and appends newFaces to this list.
		/// </summary>
		private FaceBounds activeFaces;

		/// <summary>
		/// Faces of the group being processed. CreateFaceList builds this list, and
		/// CollectNewSegments trims it to opaque faces that are not edge-on.
		/// </summary>
		private FaceBounds newFaces;

		private int newFaceCount;

		private int activeFaceCount;

		/// <summary>
		/// Linked list of segments waiting to be emitted. A segment leaves it once its x extent
		/// lies left of the sweep, or when Sweep ends.
		/// </summary>
		private Segment3 activeSegments;

		/// <summary>
		/// Segments made from the current group's flagged edges; AddSegment prepends each one.
		/// </summary>
		private Segment3 newSegments;

		private int newSegmentCount;

		private int activeSegmentCount;

		/// <summary>
		/// Holds one bit per face edge, where edge i runs from corner i to corner i + 1 and wraps
		/// at the end. Bit 0x10 of Face.Index is kept separate as the opaque flag.
		/// </summary>
		private int[] edgeMasks = new int[4];

		/// <summary>
		/// Per-axis coordinate lists. A VertexIndex holds a separate index into each list, so after
		/// compaction the three lists can have different lengths.
		/// </summary>
		internal DoubleList xCoordinates = new DoubleList(10);

		internal DoubleList yCoordinates = new DoubleList(10);

		internal DoubleList zCoordinates = new DoubleList(10);

		internal FaceList faceList = new FaceList(10);

		/// <summary>
		/// Edge directions, indexed by Segment3.Mark and by FaceBounds.EdgeIndices.
		/// </summary>
		internal Vector3List directions = new Vector3List(10);

		/// <summary>
		/// Output of Sweep: each surviving segment wrapped with the Tag of the face it came from.
		/// </summary>
		internal VisSegList visibleSegments = new VisSegList(10);

		/// <summary>
		/// tolerance snaps coordinates, compares points in xy and widens bounding boxes. epsilon
		/// guards the line determinant and snaps parameters. depthTolerance is the margin for depth
		/// against face planes and also the offset of the sweep position.
		/// </summary>
		internal double tolerance;

		internal double upperLimit;

		internal double epsilon;

		internal double depthTolerance;

		/// <summary>
		/// Receives the smallest value of each axis, which compaction then subtracts from that
		/// axis.
		/// </summary>
		internal Vector3 coordinateOrigin = new Vector3();

		private OnCreatePolyLinesDelegate createPolyLinesHandler;

		private OnGetPolyLinesFromTagDelegate getPolyLinesFromTagHandler;

		public event OnCreatePolyLinesDelegate onCreatePolyLines
		{
			add
			{
				// Lock-free subscribe: the combined delegate is stored only if the field still
				// holds the delegate it was built from. Otherwise the loop retries with the newer
				// value.
				OnCreatePolyLinesDelegate onCreatePolyLinesDelegate = createPolyLinesHandler;
				OnCreatePolyLinesDelegate onCreatePolyLinesDelegate2;
				do
				{
					onCreatePolyLinesDelegate2 = onCreatePolyLinesDelegate;
					OnCreatePolyLinesDelegate value2 = (OnCreatePolyLinesDelegate)Delegate.Combine(onCreatePolyLinesDelegate2, value);
					onCreatePolyLinesDelegate = System.Threading.Interlocked.CompareExchange(ref createPolyLinesHandler, value2, onCreatePolyLinesDelegate2);
				}
				while (onCreatePolyLinesDelegate != onCreatePolyLinesDelegate2);
			}
			remove
			{
				// Uses the same retry loop as add, with Delegate.Remove in place of Combine.
				OnCreatePolyLinesDelegate onCreatePolyLinesDelegate = createPolyLinesHandler;
				OnCreatePolyLinesDelegate onCreatePolyLinesDelegate2;
				do
				{
					onCreatePolyLinesDelegate2 = onCreatePolyLinesDelegate;
					OnCreatePolyLinesDelegate value2 = (OnCreatePolyLinesDelegate)Delegate.Remove(onCreatePolyLinesDelegate2, value);
					onCreatePolyLinesDelegate = System.Threading.Interlocked.CompareExchange(ref createPolyLinesHandler, value2, onCreatePolyLinesDelegate2);
				}
				while (onCreatePolyLinesDelegate != onCreatePolyLinesDelegate2);
			}
		}

		public event OnGetPolyLinesFromTagDelegate onGetPolyLinesFromTag
		{
			add
			{
				// Uses the same compare-and-swap retry pattern as onCreatePolyLines.
				OnGetPolyLinesFromTagDelegate onGetPolyLinesFromTagDelegate = getPolyLinesFromTagHandler;
				OnGetPolyLinesFromTagDelegate onGetPolyLinesFromTagDelegate2;
				do
				{
					onGetPolyLinesFromTagDelegate2 = onGetPolyLinesFromTagDelegate;
					OnGetPolyLinesFromTagDelegate value2 = (OnGetPolyLinesFromTagDelegate)Delegate.Combine(onGetPolyLinesFromTagDelegate2, value);
					onGetPolyLinesFromTagDelegate = System.Threading.Interlocked.CompareExchange(ref getPolyLinesFromTagHandler, value2, onGetPolyLinesFromTagDelegate2);
				}
				while (onGetPolyLinesFromTagDelegate != onGetPolyLinesFromTagDelegate2);
			}
			remove
			{
				OnGetPolyLinesFromTagDelegate onGetPolyLinesFromTagDelegate = getPolyLinesFromTagHandler;
				OnGetPolyLinesFromTagDelegate onGetPolyLinesFromTagDelegate2;
				do
				{
					onGetPolyLinesFromTagDelegate2 = onGetPolyLinesFromTagDelegate;
					OnGetPolyLinesFromTagDelegate value2 = (OnGetPolyLinesFromTagDelegate)Delegate.Remove(onGetPolyLinesFromTagDelegate2, value);
					onGetPolyLinesFromTagDelegate = System.Threading.Interlocked.CompareExchange(ref getPolyLinesFromTagHandler, value2, onGetPolyLinesFromTagDelegate2);
				}
				while (onGetPolyLinesFromTagDelegate != onGetPolyLinesFromTagDelegate2);
			}
		}

		/// <summary>
		/// All four tolerances scale with the unit. Example for mm: tolerance is 1e-7 and depthTolerance is 1e-5.
		/// </summary>
		public HiddenLine(eUnitOfMeasurement unit)
		{
			// These bits match the ones AddTriangle sets for edges 1-2, 2-3 and 3-1.
			edgeMasks[0] = 1;
			edgeMasks[1] = 2;
			edgeMasks[2] = 4;
			edgeMasks[3] = 8;
			double scale;
			// The default case uses the same factor as cm.
			switch (unit)
			{
			case eUnitOfMeasurement.mm:
				scale = 0.001;
				break;
			case eUnitOfMeasurement.cm:
				scale = 1.0;
				break;
			case eUnitOfMeasurement.m:
				scale = 0.01;
				break;
			default:
				scale = 1.0;
				break;
			}
			tolerance = BaseTolerance * scale;
			upperLimit = BaseUpperLimit * scale;
			epsilon = BaseEpsilon * scale;
			depthTolerance = BaseDepthTolerance * scale;
		}

		/// <summary>
		/// Shell-sorts one coordinate axis and snaps values that lie within tolerance of the first value
		/// of their run to that value. It then shifts the list so the smallest value becomes 0 and
		/// reports that smallest value through origin. indexMap maps each original index to the
		/// sorted position of its run's first value. Example with tolerance 1e-4: 7, 5, 5.00005 sort to 5,
		/// 5.00005, 7, snap to 5, 5, 7 and shift to 0, 0, 2 with origin 5. The map is 0→2, 1→0,
		/// 2→0. With count 0, items[0] throws and the method returns false.
		/// </summary>
		private bool SortCoordinates(int count, DoubleList values, int[] indexMap, ref double origin)
		{
			try
			{
				int gap = 0;
				int j = 0;
				int i = 0;
				IndexedValue swap = new IndexedValue(0, 0.0);
				IndexedValue[] items = new IndexedValue[count];
				// IndexedValue keeps each value's original position, so indexMap can be filled in
				// after sorting.
				for (i = 0; i < count; i++)
				{
					items[i] = new IndexedValue(i, values[i]);
				}
				// Shell sort with gaps count/2, count/4 and so on down to 1. It is not stable, but
				// values within one run snap to the same value, so their order does not matter.
				for (gap = count / 2; gap > 0; gap /= 2)
				{
					for (i = gap; i < count; i++)
					{
						for (j = i - gap; j >= 0 && items[j].Value > items[j + gap].Value; j -= gap)
						{
							swap = items[j];
							items[j] = items[j + gap];
							items[j + gap] = swap;
						}
					}
				}
				double current = items[0].Value;
				j = 0;
				for (i = 0; i < count; i++)
				{
					// Runs are measured from the run's first value, not from the neighbouring
					// value, so a chain of small steps cannot drift past tolerance.
					if (Math.Abs(current - items[i].Value) > tolerance)
					{
						current = items[i].Value;
						j = i;
					}
					values[i] = current;
					// indexMap stores the run start j, so every member of a run maps to the same
					// sorted position. RemapCoordinates later keeps only that one position.
					indexMap[items[i].Index] = j;
				}
				// After sorting, values[0] is the smallest value, so subtracting it makes every
				// value 0 or more.
				current = (origin = values[0]);
				for (i = 0; i < count; i++)
				{
					values[i] -= current;
				}
				return true;
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3022), exception.Message, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Rewrites one axis index of every face corner in two passes. The first pass sends each
		/// index through indexMap to its sorted run position and marks that position as used. The
		/// second pass packs the used positions in order into a new list and rewrites the corners
		/// again. Example continuing SortCoordinates: values 0, 0, 2 with map 0→2, 1→0, 2→0 mark
		/// positions 0 and 2. The packed list is 0, 2, so a corner that was 0 becomes 2 and then 1.
		/// </summary>
		private bool RemapCoordinates(Util.AxisType axis, int[] indexMap, ref DoubleList values)
		{
			try
			{
				int i = 0;
				int j = 0;
				int faceCount = faceList.Count;
				int count = vertexCount;
				int[] used = new int[count];
				for (i = 0; i < count; i++)
				{
					used[i] = 0;
				}
				switch (axis)
				{
				case Util.AxisType.XAxis:
					for (i = 0; i < faceCount; i++)
					{
						Face face = faceList[i];
						for (j = 0; j < face.Vertices.Length; j++)
						{
							face.Vertices[j].X = indexMap[face.Vertices[j].X];
							used[face.Vertices[j].X] = 1;
						}
					}
					break;
				case Util.AxisType.YAxis:
					for (i = 0; i < faceCount; i++)
					{
						Face face = faceList[i];
						for (j = 0; j < face.Vertices.Length; j++)
						{
							face.Vertices[j].Y = indexMap[face.Vertices[j].Y];
							used[face.Vertices[j].Y] = 1;
						}
					}
					break;
				case Util.AxisType.ZAxis:
					for (i = 0; i < faceCount; i++)
					{
						Face face = faceList[i];
						for (j = 0; j < face.Vertices.Length; j++)
						{
							face.Vertices[j].Z = indexMap[face.Vertices[j].Z];
							used[face.Vertices[j].Z] = 1;
						}
					}
					break;
				}
				// Packing in index order keeps the list ascending, so later code can compare
				// indices instead of coordinates.
				DoubleList compacted = new DoubleList(10);
				for (i = 0; i < count; i++)
				{
					if (used[i] == 1)
					{
						// used is reused as the old-to-new map. Entries that were never marked
						// stay 0, but no corner refers to them.
						used[i] = compacted.Count;
						compacted.Add(values[i]);
					}
				}
				switch (axis)
				{
				case Util.AxisType.XAxis:
					for (i = 0; i < faceCount; i++)
					{
						Face face = faceList[i];
						for (j = 0; j < face.Vertices.Length; j++)
						{
							face.Vertices[j].X = used[face.Vertices[j].X];
						}
					}
					break;
				case Util.AxisType.YAxis:
					for (i = 0; i < faceCount; i++)
					{
						Face face = faceList[i];
						for (j = 0; j < face.Vertices.Length; j++)
						{
							face.Vertices[j].Y = used[face.Vertices[j].Y];
						}
					}
					break;
				case Util.AxisType.ZAxis:
					for (i = 0; i < faceCount; i++)
					{
						Face face = faceList[i];
						for (j = 0; j < face.Vertices.Length; j++)
						{
							face.Vertices[j].Z = used[face.Vertices[j].Z];
						}
					}
					break;
				}
				// values is passed by ref, so CompactAxis receives the packed list.
				values = compacted;
				return true;
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3051), exception.Message, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Rotates each face's corners so that corner 0 has the smallest x index, with ties broken
		/// by the smaller y index, and rotates the edge bits along with them. Example: a triangle
		/// with x indices 5, 2, 7 gets start 1, so its corners become old corners 1, 2, 0 and the
		/// bit for old edge 1 moves to bit 0. Because indices are compacted and sorted, comparing
		/// them compares coordinates.
		/// </summary>
		private void NormalizeFaceStartByX()
		{
			try
			{
				int i = 0;
				int start = 0;
				int flags = 0;
				int faceIndex = 0;
				// Four slots limit faces to at most four corners, which matches the four edge
				// masks.
				VertexIndex[] corners = new VertexIndex[4];
				VertexIndex lowest = new VertexIndex(0);
				for (faceIndex = 0; faceIndex < faceList.Count; faceIndex++)
				{
					Face face = faceList[faceIndex];
					for (i = 0; i < face.Vertices.Length; i++)
					{
						corners[i] = new VertexIndex(face.Vertices[i]);
					}
					start = 0;
					VertexIndex.Copy(lowest, corners[0]);
					for (i = 1; i < face.Vertices.Length; i++)
					{
						if (corners[i].X < lowest.X)
						{
							VertexIndex.Copy(lowest, corners[i]);
							start = i;
						}
						else if (corners[i].X == lowest.X && corners[i].Y < lowest.Y)
						{
							VertexIndex.Copy(lowest, corners[i]);
							start = i;
						}
					}
					// A face that already starts at its lowest corner keeps its vertices and flags
					// unchanged.
					if (start <= 0)
					{
						continue;
					}
					// Keeps the opaque bit; the edge bits are rebuilt below.
					flags = face.Index & 0x10;
					for (i = 0; i < face.Vertices.Length; i++)
					{
						int source = (i + start) % face.Vertices.Length;
						// Copies from the snapshot in corners, because face.Vertices is
						// overwritten in place.
						VertexIndex.Copy(face.Vertices[i], corners[source]);
						if ((edgeMasks[source] & face.Index) != 0)
						{
							flags += 1 << i;
						}
					}
					face.Index = flags;
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3086), exception.Message, LoggingType.Error);
			}
		}

		/// <summary>
		/// Applies the same rotation as the x pass, but by the smallest z index only, and only to
		/// faces first to end - 1 of one x group. On a tie, the earliest corner stays first.
		/// </summary>
		private void NormalizeFaceStartByZ(int first, int end)
		{
			try
			{
				int i = 0;
				int start = 0;
				int flags = 0;
				int faceIndex = 0;
				VertexIndex[] corners = new VertexIndex[4];
				VertexIndex lowest = new VertexIndex(0);
				for (faceIndex = first; faceIndex < end; faceIndex++)
				{
					Face face = faceList[faceIndex];
					for (i = 0; i < face.Vertices.Length; i++)
					{
						corners[i] = new VertexIndex(face.Vertices[i]);
					}
					start = 0;
					VertexIndex.Copy(lowest, corners[0]);
					for (i = 1; i < face.Vertices.Length; i++)
					{
						if (corners[i].Z < lowest.Z)
						{
							VertexIndex.Copy(lowest, corners[i]);
							start = i;
						}
					}
					if (start <= 0)
					{
						continue;
					}
					flags = face.Index & 0x10;
					for (i = 0; i < face.Vertices.Length; i++)
					{
						int source = (i + start) % face.Vertices.Length;
						VertexIndex.Copy(face.Vertices[i], corners[source]);
						if ((edgeMasks[source] & face.Index) != 0)
						{
							flags += 1 << i;
						}
					}
					face.Index = flags;
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3125), exception.Message, LoggingType.Error);
			}
		}

		/// <summary>
		/// Sorts faces by the x index of their first corner. The x pass must run first so that
		/// corner 0 is the leftmost corner. Returns the start index of each run of equal x,
		/// followed by faceList.Count as an end marker. Example: x indices 0, 0, 3 give 0, 2, 3. An empty
		/// face list throws and returns null.
		/// </summary>
		private IntegerList SortFacesByX()
		{
			try
			{
				int gap = 0;
				int j = 0;
				int i = 0;
				int currentX = 0;
				Face swap = default(Face);
				IntegerList groupStarts = new IntegerList(10);
				for (gap = faceList.Count / 2; gap > 0; gap /= 2)
				{
					for (i = gap; i < faceList.Count; i++)
					{
						// Face.Copy swaps contents inside the list slots, while swap holds a
						// separate copy of one face.
						for (j = i - gap; j >= 0 && faceList[j].Vertices[0].X > faceList[j + gap].Vertices[0].X; j -= gap)
						{
							swap = new Face(faceList[j]);
							Face.Copy(faceList[j], faceList[j + gap]);
							Face.Copy(faceList[j + gap], swap);
						}
					}
				}
				groupStarts.Add(0);
				currentX = faceList[0].Vertices[0].X;
				for (i = 0; i < faceList.Count; i++)
				{
					Face face = faceList[i];
					// Uses strict greater-than, so a new group starts only where the x index
					// rises; this works because the list is already sorted.
					if (face.Vertices[0].X > currentX)
					{
						currentX = face.Vertices[0].X;
						groupStarts.Add(i);
					}
				}
				groupStarts.Add(faceList.Count);
				return groupStarts;
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3164), exception.Message, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Shell-sorts only the slice first to end - 1 by the z index of corner 0. Here j is offset
		/// by first, while gap and i count within the slice. Example with first 4 and end 7: count
		/// is 3, gap is 1, and i = 1 compares slots 4 and 5.
		/// </summary>
		private void SortFacesByZ(int first, int end)
		{
			try
			{
				int gap = 0;
				int i = 0;
				int count = end - first;
				for (gap = count / 2; gap > 0; gap /= 2)
				{
					for (i = gap; i < count; i++)
					{
						for (int j = i - gap + first; j >= first && faceList[j].Vertices[0].Z > faceList[j + gap].Vertices[0].Z; j -= gap)
						{
							Face swap = new Face(faceList[j]);
							Face.Copy(faceList[j], faceList[j + gap]);
							Face.Copy(faceList[j + gap], swap);
						}
					}
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3195), exception.Message, LoggingType.Error);
			}
		}

		/// <summary>
		/// Stores a direction scaled so that |x| + |y| = 1, with z scaled by the same factor.
		/// Example: delta (3, -1, 2) has sum 4 and gives (0.75, -0.25, 0.5). A delta whose x and y
		/// both lie within tolerance stores a zero vector.
		/// </summary>
		internal bool AddDirection(Vector3 from, Vector3 to)
		{
			Vector3 delta = to - from;
			double absX = Math.Abs(delta.x);
			double absY = Math.Abs(delta.y);
			double sum = absX + absY;
			if (absX <= tolerance && absY <= tolerance)
			{
				// A zero vector is still added, so every call adds exactly one entry and the
				// indices into directions stay aligned.
				directions.Add(new Vector3());
			}
			else
			{
				directions.Add(new Vector3(delta.x / sum, delta.y / sum, delta.z / sum));
			}
			return true;
		}

		internal Vector3 GetVertex(VertexIndex vertex)
		{
			// Looks up each axis through its own index. After compaction the result is relative to
			// coordinateOrigin.
			return new Vector3(xCoordinates[vertex.X], yCoordinates[vertex.Y], zCoordinates[vertex.Z]);
		}

		/// <summary>
		/// Prepends a segment to newSegments, so the list ends up in reverse order of creation.
		/// Index holds the owning face's position in faceList and Mark holds the direction index.
		/// Bounds are refreshed for the box tests in ClipSegmentByFace and RetireFinished.
		/// </summary>
		private bool AddSegment(VertexIndex start, VertexIndex end, int faceIndex, int directionIndex)
		{
			newSegments = new Segment3
			{
				Next = ((newSegments != null) ? newSegments : null),
				Index = faceIndex,
				Mark = directionIndex,
				Start = GetVertex(start),
				End = GetVertex(end)
			};
			newSegments.UpdateBounds();
			return true;
		}

		/// <summary>
		/// Makes an unlinked segment that carries the source's face and direction. Its end points
		/// are copies, so later in-place edits of start or end do not reach it.
		/// </summary>
		private Segment3 CreateSegment(Vector3 start, Vector3 end, Segment3 source)
		{
			Segment3 segment = new Segment3
			{
				Next = null,
				Index = source.Index,
				Mark = source.Mark,
				Start = new Vector3(start),
				End = new Vector3(end)
			};
			segment.UpdateBounds();
			return segment;
		}

		/// <summary>
		/// Builds newFaces as a chain of FaceBounds for faces first to end - 1, in list order;
		/// after SortFacesByZ that is rising z of corner 0. It needs first &lt; end.
		/// </summary>
		private bool CreateFaceList(int first, int end)
		{
			try
			{
				FaceBounds last = (newFaces = new FaceBounds(this, first));
				FaceBounds next = null;
				for (int i = first + 1; i < end; i++)
				{
					next = (last.Next = new FaceBounds(this, i));
					last = next;
				}
				return true;
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3226), exception.Message, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Unlinks current and moves it to its successor while leaving previous in place, so a loop
		/// that calls this must not advance previous. Removing the head moves head instead.
		/// </summary>
		private void RemoveFace(ref FaceBounds head, ref FaceBounds current, ref FaceBounds previous)
		{
			if (current.Equals(head))
			{
				head = current.Next;
				current = null;
				current = head;
				return;
			}
			previous.Next = current.Next;
			current = null;
			current = previous.Next;
		}

		/// <summary>
		/// Intersects two lines in the xy plane. A determinant within epsilon means the lines are
		/// parallel and gives null. z is taken along the first line.
		/// </summary>
		private Vector3 IntersectLines(Vector3 origin, Vector3 direction, Vector3 otherOrigin, Vector3 otherDirection)
		{
			double determinant = direction.y * otherDirection.x - direction.x * otherDirection.y;
			if (Math.Abs(determinant) <= epsilon)
			{
				return null;
			}
			// Example: origin (0, 0) along (1, 0) and other origin (0.5, -1) along (0, 1) give
			// determinant -1 and t = (-1·0 - 0.5·1) / -1 = 0.5. The point is therefore (0.5, 0),
			// with z = origin.z + 0.5·direction.z.
			double t = ((otherOrigin.y - origin.y) * otherDirection.x - (otherOrigin.x - origin.x) * otherDirection.y) / determinant;
			return new Vector3(origin.x + t * direction.x, origin.y + t * direction.y, origin.z + t * direction.z);
		}

		/// <summary>
		/// Measures the position along the larger of the x and y extents, so steep edges do not
		/// divide by a tiny x. Results within epsilon of 0 or 1 snap to exactly 0 or 1.
		/// </summary>
		private double GetParameter(Vector3 start, Vector3 end, Vector3 point)
		{
			double t = 0.0;
			Vector2 delta = new Vector2(end.x - start.x, end.y - start.y);
			// Example: start (0, 0), end (1, 4) and point (0.25, 1) give |x| = 1 < |y| = 4, so t =
			// 1 / 4 = 0.25. When both extents are 0, t stays 0.
			if (Math.Abs(delta.x) > 1E-99)
			{
				t = (point.x - start.x) / delta.x;
			}
			if (Math.Abs(delta.x) < Math.Abs(delta.y))
			{
				t = (point.y - start.y) / delta.y;
			}
			if (Math.Abs(t) < epsilon)
			{
				return 0.0;
			}
			if (Math.Abs(t - 1.0) < epsilon)
			{
				return 1.0;
			}
			return t;
		}

		/// <summary>
		/// The crossing lies on the first line with no range check there; only its position on the
		/// edge decides the result. GetParameter has already snapped values near the ends to
		/// exactly 0 or 1, which the 1e-10 checks then catch.
		/// </summary>
		private IntersectionKind IntersectEdge(Vector3 origin, Vector3 direction, Vector3 edgeStart, Vector3 edgeDirection, Vector3 edgeEnd, out Vector3 intersection)
		{
			intersection = IntersectLines(origin, direction, edgeStart, edgeDirection);
			if (intersection != null)
			{
				double t = GetParameter(edgeStart, edgeEnd, intersection);
				if (t >= 0.0 && t <= 1.0)
				{
					if (Math.Abs(t) < 1E-10)
					{
						return IntersectionKind.AtStart;
					}
					if (Math.Abs(t - 1.0) < 1E-10)
					{
						return IntersectionKind.AtEnd;
					}
					return IntersectionKind.Inside;
				}
			}
			return IntersectionKind.None;
		}

		/// <summary>
		/// Compares x and y only, strictly within tolerance; z is ignored.
		/// </summary>
		private bool SamePoint(Vector3 first, Vector3 second)
		{
			return Math.Abs(first.x - second.x) < tolerance && Math.Abs(first.y - second.y) < tolerance;
		}

		/// <summary>
		/// enter and exit are where the segment's line crosses the face outline. If neither
		/// crossing point lies above the face plane by more than -depthTolerance, the face cannot hide anything
		/// here. Otherwise the part of the segment between the crossings is cut away. Depending on
		/// where the ends fall, this shortens the segment, replaces it, marks it for removal with
		/// Index = -1, or splits it and links the new tail after it.
		/// </summary>
		private bool ClipSegment(bool startBehind, bool endBehind, Vector3 enter, Vector3 exit, Face face, ref Segment3 segment, out int added)
		{
			added = 0;
			double lower = 0.0;
			double upper = 1.0;
			double enterDepth = enter.z - face.Plane.ZCoordinate(enter);
			double exitDepth = exit.z - face.Plane.ZCoordinate(exit);
			// enter and exit lie on the segment's line, so their z is the segment's z at that
			// point. Depth is measured against the face plane at the same xy.
			bool enterAbove = enterDepth > 0.0 - depthTolerance;
			bool exitAbove = exitDepth > 0.0 - depthTolerance;
			if (!enterAbove && !exitAbove)
			{
				return true;
			}
			// These are local copies: later code edits segment.End in place, while start and end
			// must keep the original ends.
			Vector3 start = new Vector3(segment.Start);
			Vector3 end = new Vector3(segment.End);
			// startParam and endParam place the segment ends on the span from enter to exit, where
			// 0 is enter and 1 is exit. Example: a span from x 2 to x 6 with ends at x 1 and x 4
			// gives -0.25 and 0.5.
			double startParam = GetParameter(enter, exit, start);
			double endParam = GetParameter(enter, exit, end);
			// Both ends lie outside the span on the same side, so the segment misses the face.
			if ((startParam <= lower && endParam <= lower) || (startParam >= upper && endParam >= upper))
			{
				return true;
			}
			// The start's z is at least depthTolerance over the plane and the end's is not. The
			// segment is split where its line meets the plane (pierce), and pierce is clamped to
			// enter or exit when it falls outside the span.
			if (!startBehind && endBehind)
			{
				Vector3 pierce = face.Plane.RayIntersection(start, directions[segment.Mark], epsilon);
				if (pierce != null)
				{
					endParam = GetParameter(enter, exit, pierce);
					if (endParam <= lower)
					{
						if (startParam <= lower)
						{
							return true;
						}
						pierce = new Vector3(enter);
						endParam = 0.0;
					}
					else if (endParam >= upper)
					{
						if (startParam >= upper)
						{
							return true;
						}
						pierce = new Vector3(exit);
						endParam = 1.0;
					}
					// No part remains before pierce, so the segment becomes pierce to end and is
					// otherwise left as it is. If that part has no length either, the segment is
					// marked for removal.
					if (SamePoint(start, pierce))
					{
						segment.Start = pierce;
						if (SamePoint(end, pierce))
						{
							segment.Index = -1;
						}
						else
						{
							segment.UpdateBounds();
						}
						return true;
					}
					// Otherwise the segment is cut to start..pierce, and the part pierce..end is
					// linked right after it. added = 1 tells ClipSegments to skip that part for
					// this face.
					segment.End.CopyValuesFrom(pierce);
					if (!SamePoint(end, pierce))
					{
						added = 1;
						Segment3 rest = CreateSegment(pierce, end, segment);
						if (rest == null)
						{
							return false;
						}
						Segment3 following = segment.Next;
						segment.Next = rest;
						rest.Next = following;
						segment.UpdateBounds();
					}
					// From here on, end and endParam describe the shortened segment, which the
					// general cases below clip further.
					end.CopyValuesFrom(pierce);
				}
				else
				{
					return true;
				}
			}
			Vector3 point = new Vector3(exit);
			// Start is inside the span, so the end outside decides which crossing becomes the new
			// start. Example: startParam 0.3 with endParam 1.6 moves the start to exit, and
			// endParam -0.4 moves it to enter. If the end is inside too, the whole segment is
			// hidden.
			if (startParam >= lower && startParam <= upper)
			{
				if (endParam >= lower && endParam <= upper)
				{
					segment.Index = -1;
					return true;
				}
				if (endParam <= lower)
				{
					point = new Vector3(enter);
				}
				if (SamePoint(end, point))
				{
					segment.Index = -1;
					return true;
				}
				segment.Start = point;
				segment.UpdateBounds();
				return true;
			}
			// End is inside the span; this mirrors the case above and moves the end to the
			// crossing on the start's side.
			if (endParam >= lower && endParam <= upper)
			{
				if (startParam <= lower)
				{
					point = new Vector3(enter);
				}
				if (SamePoint(start, point))
				{
					segment.Index = -1;
					return true;
				}
				segment.End = point;
				segment.UpdateBounds();
				return true;
			}
			// Both ends lie outside on opposite sides, so the span lies within the segment, and
			// first is the crossing nearer the start. Example: startParam -0.5 with endParam 1.5
			// keeps start..enter and exit..end.
			Vector3 first = new Vector3(enter);
			Vector3 second = new Vector3(exit);
			if (startParam >= upper)
			{
				first = new Vector3(exit);
				second = new Vector3(enter);
			}
			// If start already sits on first, only second..end can remain. Otherwise the segment
			// becomes start..first, and a tail second..end is added unless it has no length.
			if (!SamePoint(start, first))
			{
				segment.End = first;
				segment.UpdateBounds();
			}
			else
			{
				if (SamePoint(end, second))
				{
					segment.Index = -1;
				}
				else
				{
					segment.Start = second;
					segment.UpdateBounds();
				}
				return true;
			}
			if (!SamePoint(end, second))
			{
				added = 1;
				Segment3 tail = CreateSegment(second, end, segment);
				if (tail == null)
				{
					return false;
				}
				Segment3 followingTail = segment.Next;
				segment.Next = tail;
				tail.Next = followingTail;
			}
			return true;
		}

		/// <summary>
		/// Bounding boxes are compared first, widened by tolerance, so a segment and face that are far
		/// apart cost nothing.
		/// </summary>
		private bool ClipSegmentByFace(bool startBehind, bool endBehind, FaceBounds face, ref Segment3 segment, ref int added)
		{
			Segment3 current = segment;
			if (current.Max.x < face.Min.x - tolerance || current.Min.x > face.Max.x + tolerance || current.Max.y < face.Min.y - tolerance || current.Min.y > face.Max.y + tolerance)
			{
				return true;
			}
			Vector3 start = new Vector3(current.Start);
			Face polygon = faceList[face.FaceIndex];
			int edgeCount = polygon.Vertices.Length;
			int hits = 0;
			Vector3 intersection = null;
			Vector3 enter = new Vector3();
			Vector3 exit = new Vector3();
			for (int i = 0; i < edgeCount; i++)
			{
				// With no crossing found before the last edge, at most one more can come, so a
				// pair can no longer be found and the scan ends.
				if (i == edgeCount - 1 && hits == 0)
				{
					break;
				}
				int next = i + 1;
				if (next >= polygon.Vertices.Length)
				{
					next = 0;
				}
				Vector3 edgeStart = polygon.GetVertex(i);
				Vector3 edgeEnd = polygon.GetVertex(next);
				// The segment's whole line is tested, not just its extent; ClipSegment then
				// handles where the ends lie.
				IntersectionKind kind = IntersectEdge(start, directions[current.Mark], edgeStart, directions[face.EdgeIndices[i]], edgeEnd, out intersection);
				if (kind != IntersectionKind.None)
				{
					hits++;
					// A crossing at the end corner also starts the next edge, so i++ skips that
					// edge and the corner is not counted twice. A crossing at the start corner
					// drops the closing edge from the scan; for corner 0, that edge ends at the
					// same corner.
					if (kind == IntersectionKind.AtEnd)
					{
						i++;
					}
					else if (kind == IntersectionKind.AtStart)
					{
						edgeCount--;
					}
					if (hits == 1)
					{
						enter = new Vector3(intersection);
					}
					else
					{
						exit = new Vector3(intersection);
						break;
					}
				}
			}
			// Exactly two crossings are needed. With one crossing or none, the segment is left
			// unchanged.
			if (hits == 2)
			{
				// ClipSegments calls this only when at least one end is not behind, so the swap
				// makes start the end that is not behind. ClipSegment's pierce step expects that
				// order.
				if (startBehind)
				{
					current.Start = new Vector3(current.End);
					current.End = start;
					startBehind = false;
					endBehind = true;
				}
				return ClipSegment(startBehind, endBehind, enter, exit, polygon, ref segment, out added);
			}
			return true;
		}

		/// <summary>
		/// Uses the same unlink pattern as RemoveFace: previous stays, and current moves to its
		/// successor.
		/// </summary>
		private void RemoveSegment(ref Segment3 head, ref Segment3 current, ref Segment3 previous)
		{
			if (current.Equals(head))
			{
				head = current.Next;
				current = head;
			}
			else
			{
				previous.Next = current.Next;
				current = previous.Next;
			}
		}

		/// <summary>
		/// Tests every segment in the list against every face in faces, with faces in the outer
		/// loop, and edits the list in place. Segments removed by clipping are unlinked, and split
		/// tails are skipped for the face that made them. The count from the last pass is stored as
		/// newSegmentCount when segments is the newSegments field, otherwise as activeSegmentCount.
		/// The 100000 guards stop a pass after that many steps.
		/// </summary>
		private bool ClipSegments(FaceBounds faces, ref Segment3 segments)
		{
			if (faces == null || segments == null)
			{
				return true;
			}
			int added = 0;
			int segmentCount = 0;
			FaceBounds face = faces;
			Segment3 previous = null;
			Segment3 current = null;
			int faceGuard = 0;
			while (face != null)
			{
				int faceIndex = face.FaceIndex;
				faceGuard++;
				if (faceGuard > 100000)
				{
					break;
				}
				segmentCount = 0;
				current = segments;
				int segmentGuard = 0;
				while (current != null)
				{
					segmentCount++;
					segmentGuard++;
					if (segmentGuard > 100000)
					{
						break;
					}
					// A segment is not tested against its own face. Nor is it tested when its
					// highest z is at or below the face's lowest z.
					if (current.Index == faceIndex || !(current.Max.z > face.Min.z))
					{
						previous = current;
						current = previous.Next;
						continue;
					}
					added = 0;
					Face polygon = faceList[faceIndex];
					double startDepth = current.Start.z - polygon.Plane.ZCoordinate(current.Start);
					double endDepth = current.End.z - polygon.Plane.ZCoordinate(current.End);
					// When both ends are below the plane by less than depthTolerance, the face is not tested
					// against this segment.
					bool startBehind = startDepth < depthTolerance;
					bool endBehind = endDepth < depthTolerance;
					if (!startBehind || !endBehind)
					{
						if (!ClipSegmentByFace(startBehind, endBehind, face, ref current, ref added))
						{
							return false;
						}
						if (current.Index == -1)
						{
							// RemoveSegment has already moved current on, and segmentCount is
							// lowered to undo this step's count.
							RemoveSegment(ref segments, ref current, ref previous);
							segmentCount--;
							continue;
						}
					}
					previous = current;
					// Skips the tail just linked after current, so the same face does not clip it
					// again.
					if (added != 0)
					{
						previous = current.Next;
					}
					current = previous.Next;
				}
				if (segments == null)
				{
					break;
				}
				face = face.Next;
			}
			if (segments == newSegments)
			{
				newSegmentCount = segmentCount;
			}
			else
			{
				activeSegmentCount = segmentCount;
			}
			return true;
		}

		/// <summary>
		/// Only flagged edges that do not collapse to a point in xy become segments. Only opaque
		/// faces with a plane that is not edge-on (|n.z| &gt; tolerance) stay in the face list, because
		/// only those can hide edges. The new segments are then clipped against the faces of their
		/// own group.
		/// </summary>
		private bool CollectNewSegments()
		{
			FaceBounds face = newFaces;
			FaceBounds previous = null;
			newSegments = null;
			newSegmentCount = 0;
			while (face != null)
			{
				Face polygon = faceList[face.FaceIndex];
				for (int i = 0; i < polygon.Vertices.Length; i++)
				{
					if ((edgeMasks[i] & polygon.Index) == 0)
					{
						continue;
					}
					int next = (i + 1) % polygon.Vertices.Length;
					VertexIndex edgeStart = polygon.Vertices[i];
					VertexIndex edgeEnd = polygon.Vertices[next];
					// Corners are compared by compacted index, so equal x and y indices mean the
					// edge has no length in xy within tolerance.
					if (edgeStart.X != edgeEnd.X || edgeStart.Y != edgeEnd.Y)
					{
						if (!AddSegment(edgeStart, edgeEnd, face.FaceIndex, face.EdgeIndices[i]))
						{
							return false;
						}
						newSegmentCount++;
					}
				}
				if (polygon.Plane != null && (polygon.Index & 0x10) != 0 && Math.Abs(polygon.Plane.n.z) > tolerance)
				{
					previous = face;
					face = previous.Next;
					continue;
				}
				// RemoveFace moves face to its successor, so the loop does not advance here.
				RemoveFace(ref newFaces, ref face, ref previous);
				newFaceCount--;
			}
			if (newSegments == null || newFaces == null)
			{
				return true;
			}
			return ClipSegments(newFaces, ref newSegments);
		}

		/// <summary>
		/// Wraps a finished segment with the Tag of the face at its Index.
		/// </summary>
		private bool EmitSegment(Segment3 segment)
		{
			Face face = faceList[segment.Index];
			visibleSegments.AddItem(new VisSeg(segment, face.Tag));
			return true;
		}

		/// <summary>
		/// New faces first clip the segments already active, then active faces clip the new
		/// segments; CollectNewSegments has already clipped the new segments by their own group.
		/// Only after that is anything retired and are the new lists appended.
		/// </summary>
		private bool Advance(double sweepX)
		{
			if (!ClipSegments(newFaces, ref activeSegments))
			{
				return false;
			}
			if (!ClipSegments(activeFaces, ref newSegments))
			{
				return false;
			}
			return RetireFinished(sweepX);
		}

		/// <summary>
		/// Drops faces and segments whose x extent ends at or left of sweepX, emitting such
		/// segments first. Later groups start at or right of this group's x, so these faces and
		/// segments meet nothing further. The new lists are then appended at the tail, which is the
		/// last node each loop kept.
		/// </summary>
		private bool RetireFinished(double sweepX)
		{
			FaceBounds face = activeFaces;
			FaceBounds previousFace = null;
			Segment3 segment = activeSegments;
			Segment3 previousSegment = null;
			while (face != null)
			{
				if (face.Max.x <= sweepX)
				{
					RemoveFace(ref activeFaces, ref face, ref previousFace);
					activeFaceCount--;
					continue;
				}
				previousFace = face;
				face = previousFace.Next;
			}
			// If every face was retired, previousFace stays null and newFaces becomes the whole
			// list.
			if (previousFace != null)
			{
				previousFace.Next = newFaces;
			}
			else
			{
				activeFaces = newFaces;
			}
			while (segment != null)
			{
				if (segment.Max.x <= sweepX)
				{
					if (!EmitSegment(segment))
					{
						return false;
					}
					RemoveSegment(ref activeSegments, ref segment, ref previousSegment);
					activeSegmentCount--;
				}
				else
				{
					previousSegment = segment;
					segment = previousSegment.Next;
				}
			}
			if (previousSegment != null)
			{
				previousSegment.Next = newSegments;
			}
			else
			{
				activeSegments = newSegments;
			}
			return true;
		}

		/// <summary>
		/// Runs the plane sweep. Faces are grouped by equal leftmost x index, and each group in
		/// turn turns its edges into segments, is clipped against itself and the active lists, and
		/// then joins them. Segments still active after the last group are emitted, and the
		/// counters are reset.
		/// </summary>
		private bool Sweep()
		{
			try
			{
				NormalizeFaceStartByX();
				IntegerList groupStarts = SortFacesByX();
				if (groupStarts == null)
				{
					return false;
				}
				for (int i = 0; i < groupStarts.Count - 1; i++)
				{
					// sweepX sits depthTolerance left of the group's x, so geometry that only touches the new
					// group is not retired too early.
					double sweepX = faceList[groupStarts[i]].GetX(0) - depthTolerance;
					// The z pass only reorders corners within this group's faces. The grouping and
					// sweepX were taken from corner 0 before this rotation.
					NormalizeFaceStartByZ(groupStarts[i], groupStarts[i + 1]);
					// CollectNewSegments lowers this count for each face it drops.
					newFaceCount = groupStarts[i + 1] - groupStarts[i];
					if (newFaceCount > 1)
					{
						SortFacesByZ(groupStarts[i], groupStarts[i + 1]);
					}
					if (!CreateFaceList(groupStarts[i], groupStarts[i + 1]))
					{
						return false;
					}
					if (!CollectNewSegments())
					{
						return false;
					}
					if (!Advance(sweepX))
					{
						return false;
					}
					// The counts are added only after RetireFinished has merged the lists.
					activeSegmentCount += newSegmentCount;
					activeFaceCount += newFaceCount;
				}
				// Any segment still active was never passed by the sweep, so it is emitted as
				// visible.
				for (Segment3 segment = activeSegments; segment != null; segment = segment.Next)
				{
					if (!EmitSegment(segment))
					{
						return false;
					}
				}
				newSegmentCount = 0;
				newFaceCount = 0;
				activeSegmentCount = 0;
				activeFaceCount = 0;
				return true;
			}
			catch (Exception exception)
			{
				Logging.Log(this, QW.L(3261), exception.Message, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Snaps, shifts and sorts one axis, then rewrites face corners as indices into the packed
		/// list, which replaces the axis list. Every axis uses vertexCount as its length, because
		/// compacting the other axes does not touch this list.
		/// </summary>
		private bool CompactAxis(Util.AxisType axis)
		{
			int count = vertexCount;
			int[] indexMap = new int[count];
			bool sorted = false;
			DoubleList values = null;
			switch (axis)
			{
			case Util.AxisType.XAxis:
				// The smallest value goes into coordinateOrigin through ref.
				sorted = SortCoordinates(count, xCoordinates, indexMap, ref coordinateOrigin.x);
				values = xCoordinates;
				break;
			case Util.AxisType.YAxis:
				sorted = SortCoordinates(count, yCoordinates, indexMap, ref coordinateOrigin.y);
				values = yCoordinates;
				break;
			case Util.AxisType.ZAxis:
				sorted = SortCoordinates(count, zCoordinates, indexMap, ref coordinateOrigin.z);
				values = zCoordinates;
				break;
			}
			if (!sorted)
			{
				return false;
			}
			if (!RemapCoordinates(axis, indexMap, ref values))
			{
				return false;
			}
			switch (axis)
			{
			case Util.AxisType.XAxis:
				xCoordinates.Clear();
				xCoordinates = values;
				break;
			case Util.AxisType.YAxis:
				yCoordinates.Clear();
				yCoordinates = values;
				break;
			case Util.AxisType.ZAxis:
				zCoordinates.Clear();
				zCoordinates = values;
				break;
			}
			return true;
		}

		/// <summary>
		/// Compacts x, y and z in turn, then computes each face's plane only once all three axes
		/// hold their final values.
		/// </summary>
		private bool CompactCoordinates()
		{
			if (!CompactAxis(Util.AxisType.XAxis))
			{
				return false;
			}
			if (!CompactAxis(Util.AxisType.YAxis))
			{
				return false;
			}
			if (!CompactAxis(Util.AxisType.ZAxis))
			{
				return false;
			}
			IEnumerator enumerator = faceList.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					((Face)enumerator.Current).ComputePlane();
				}
			}
			finally
			{
				if (enumerator is IDisposable disposable)
				{
					disposable.Dispose();
				}
			}
			return true;
		}

		/// <summary>
		/// Puts visible segments into groups, looked up with FindByTag by each segment's Source.
		/// When the lookup finds none, a new group is created and added. Groups keep the order of
		/// the segments that open them.
		/// </summary>
		private VisSegGroupList GroupSegments()
		{
			VisSegGroupList groups = new VisSegGroupList(10);
			IEnumerator enumerator = visibleSegments.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					VisSeg segment = (VisSeg)enumerator.Current;
					hVisSegGroup group = groups.FindByTag(segment.Source);
					if (group != null)
					{
						group.Segments.Add(segment);
					}
					else
					{
						(group = new hVisSegGroup(this)).Segments.Add(segment);
						groups.AddItem(group);
					}
				}
			}
			finally
			{
				if (enumerator is IDisposable disposable)
				{
					disposable.Dispose();
				}
			}
			return groups;
		}

		/// <summary>
		/// With both events attached, every segment is first passed to onCreatePolyLines, and only
		/// then is onGetPolyLinesFromTag asked about each segment's Source. With one or none
		/// attached, the polylines come from the segment groups instead.
		/// </summary>
		private Poly2List BuildPolyLines()
		{
			Poly2List poly2List = new Poly2List();
			if (createPolyLinesHandler != null && getPolyLinesFromTagHandler != null)
			{
				foreach (VisSeg segment in visibleSegments)
				{
					createPolyLinesHandler(this, segment);
				}
				foreach (VisSeg segment in visibleSegments)
				{
					Poly2List value = getPolyLinesFromTagHandler(this, segment.Source);
					if (value != null)
					{
						poly2List.AddRange(value);
					}
				}
			}
			else
			{
				foreach (hVisSegGroup item in GroupSegments())
				{
					Poly2List value2 = item.FindPolyLines();
					if (value2 != null)
					{
						poly2List.AddRange(value2);
					}
				}
			}
			return poly2List;
		}

		/// <summary>
		/// Drops the lists after a successful Compute. Afterwards, AddTriangle and Compute reach a
		/// null list, catch the exception, and return false or null.
		/// </summary>
		private void Clear()
		{
			newSegmentCount = (activeSegmentCount = (activeFaceCount = 0));
			zCoordinates = (yCoordinates = (xCoordinates = null));
			directions = null;
			faceList = null;
			visibleSegments = null;
		}

		/// <summary>
		/// Appends the three corners to the axis lists and adds a face whose corners refer to them.
		/// Bits 1, 2 and 4 mark edges 1-2, 2-3 and 3-1 as drawn, and bit 16 marks the face as
		/// opaque so it can hide edges. Example: an opaque face with visible12 and visible31 sets
		/// bits 1, 4 and 16.
		/// </summary>
		public bool AddTriangle(Vector3 p1, Vector3 p2, Vector3 p3, bool visible12, bool visible23, bool visible31, bool transparent, object tag)
		{
			try
			{
				double scale = 1.0;
				Face face = new Face(this, 3);
				if (!transparent)
				{
					face.Index |= 16;
				}
				if (visible12)
				{
					face.Index |= 1;
				}
				if (visible23)
				{
					face.Index |= 2;
				}
				if (visible31)
				{
					face.Index |= 4;
				}
				face.Tag = tag;
				// count is the position of p1 in all three lists.
				int count = xCoordinates.Count;
				_ = xCoordinates.Add(p1.x * scale);
				_ = yCoordinates.Add(p1.y * scale);
				_ = zCoordinates.Add(p1.z * scale);
				_ = xCoordinates.Add(p2.x * scale);
				_ = yCoordinates.Add(p2.y * scale);
				_ = zCoordinates.Add(p2.z * scale);
				_ = xCoordinates.Add(p3.x * scale);
				_ = yCoordinates.Add(p3.y * scale);
				_ = zCoordinates.Add(p3.z * scale);
				// vertexCount follows the list length, which later sizes the index maps.
				vertexCount = xCoordinates.Count;
				face.Vertices[0] = new VertexIndex(count);
				face.Vertices[1] = new VertexIndex(count + 1);
				face.Vertices[2] = new VertexIndex(count + 2);
				faceList.AddItem(face);
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Runs compaction, the sweep and polyline building in that order. Fewer than three
		/// coordinate entries, meaning no triangle, give an empty list. A failure in any step gives
		/// null, and Clear runs only once a result has been built.
		/// </summary>
		public Poly2List Compute()
		{
			try
			{
				if (xCoordinates.Count < 3)
				{
					return new Poly2List();
				}
				if (!CompactCoordinates())
				{
					return null;
				}
				if (!Sweep())
				{
					return null;
				}
				// No visible segments returns null, unlike the empty list returned when there are
				// no triangles.
				if (visibleSegments.Count < 1)
				{
					return null;
				}
				Poly2List result = BuildPolyLines();
				Clear();
				return result;
			}
			catch
			{
				return null;
			}
		}
	}
}
