using Cyg = Brivelin.CyMath;

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Summary description for Intersection2.
	/// </summary>
	public sealed class Intersection2
	{
		/// <summary>
		/// Possible types of line/line intersections.
		/// </summary>
		public enum LineIntersectionType
		{
			/// <summary>
			/// Denotes that there is no intersection between two lines.
			/// </summary>
			None = 0,
			/// <summary>
			/// Denotes that the lines are intersecting but there is no
			/// real overlap of the lines.
			/// </summary>
			Outside = 1,
			/// <summary>
			/// Lines overlap in their rectangles.
			/// </summary>
			InsideBoth = 2,
			/// <summary>
			/// The intersection is only inside the first line.
			/// </summary>
			InsideLine1 = 3,
			/// <summary>
			/// The intersection is only inside the second line.
			/// </summary>
			InsideLine2 = 4,
			/// <summary>
			/// The intersection point lies within both segments (InsideBoth).
			/// </summary>
			TwoSegmentsAreIntersectionPoint = InsideBoth,
			/// <summary>
			/// The first line, taken as a ray, reaches the second segment. The types here tell only
			/// segments apart, and a ray that reaches the segment from within its own segment
			/// meets it within both (InsideBoth).
			/// </summary>
			RayAReachesSegmentB = InsideBoth,
			// Names of other versions for the same cases (013's wall intersection reads them).
			/// <summary>The point lies within both segments (InsideBoth).</summary>
			Intersection = InsideBoth, Intersect = InsideBoth, IntersectSegments = InsideBoth, ExactIntersection = InsideBoth,
			Real = InsideBoth, CrossIntersection = InsideBoth, LinesCross = InsideBoth, LinesCrossing = InsideBoth,
			ContainedInFirstSegment = InsideBoth, AIntersectBSegmentRange = InsideBoth, Single = InsideBoth,
			Unlimited = InsideBoth, Normal = InsideBoth,
			/// <summary>The point lies within the first segment only (InsideLine1).</summary>
			ASegmentIntersectB = InsideLine1, LineBEdgeInsideA = InsideLine1,
			/// <summary>The point lies within the second segment only (InsideLine2).</summary>
			ContainedInSecondSegment = InsideLine2, ContainedInFirstSegmentExtended = InsideLine2, LineHit = InsideLine2,
			BSegmentIntersectA = InsideLine2, LineAEdgeInsideB = InsideLine2, IntersectOnAny = InsideLine2, DoesNotSegment1 = InsideLine2,
			/// <summary>The point lies on the lines' extensions only (Outside).</summary>
			ExtendedIntersection = Outside, Virtual = Outside,
			/// <summary>No intersection (None).</summary>
			NoIntersection = None,
			/// <summary>
			/// Cases other versions tell apart and IntersectionTwoLines does not (it reports
			/// parallel and collinear lines as no hit, and a crossing at a segment end as
			/// InsideBoth): never returned.
			/// </summary>
			Parallel = 5, Colinear = 6, Overlap = 7, Overlapped = Overlap, LinePerpendicular = 8,
			First_CrossesSecond_FirstIntersectionOnJunction = 9, First_CrossesSecond_SecondIntersectionOnJunction = 10
		};

		/// <summary>
		/// Possible types of polygon/polygon intersections.
		/// </summary>
		public enum PolyRelationType
		{
			/// <summary>
			/// Polygons are not related to each other.
			/// </summary>
			None = 0,
			/// <summary>
			/// Polygon/polygon only intersect.
			/// </summary>
			Intersection = 1,
			/// <summary>
			/// The first polynom is inside the second polynom.
			/// </summary>
			P1InsideP2 = 2,
			/// <summary>
			/// The second polynom is inside the first polynom.
			/// </summary>
			P2InsideP1 = 3,
			// Names of other versions for the same relations (013's wall intersection reads them).
			PolyRelationTypeNone = None, OverlapOut = None, Overlap = Intersection, Inside = P1InsideP2
		}

		#region Internal classes - primarily for Intersection-Tests

		/// <summary>
		/// Contains results for line intersections.
		/// </summary>
		public struct LineIntersectionResult
		{
			#region Construction and Destruction
			
			/// <summary>
			/// Creates a line intersection result with the given attributes.
			/// </summary>
			public LineIntersectionResult(bool hit, Cyg.Vector2 ip, LineIntersectionType type)
			{
				this.Hit = hit;
				this.IntersectionPoint = ip;
				this.Type = type;
			}
			#endregion // Construction and Destruction

			#region ... and the member variables for this struct
			/// <summary>
			/// True if an intersection was found.
			/// </summary>
			public bool Hit;
			/// <summary>
			/// The point of intersection if Hit return is true.
			/// </summary>
			public Cyg.Vector2 IntersectionPoint;
			/// <summary>
			/// The type of the intersection, if Hit return is true.
			/// </summary>
			public LineIntersectionType Type;
			#endregion // ... and the member variables for this struct
		}
		#endregion // Internal classes

		#region Constructor and destructor

		/// <summary>
		/// Initializes a new instance of the <see cref="Intersection2"/> class.
		/// </summary>
		private Intersection2()
		{
		}
		#endregion // Constructor and destructor

		#region Class internal definitios

		/// <summary>
		/// Conditional parameter for the correct check of doubles.
		/// </summary>
		private const double	EPS	= 1.0E-10;
		#endregion // Class internal definitios

		#region Class methods start here

		/// <summary>
		/// Calculates the intersection of two lines.
		/// </summary>
		/// <param name="p1">Start point of the first line.</param>
		/// <param name="p2">End point of the first line.</param>
		/// <param name="p3">Start point of the second line.</param>
		/// <param name="p4">End point of the second line.</param>
		public static LineIntersectionResult IntersectionTwoLines(Cyg.Vector2 p1, Cyg.Vector2 p2,
			Cyg.Vector2 p3, Cyg.Vector2 p4)
		{
			#region Variable declaration
			Line2 line1	= new Line2(p1, p2);
			Line2 line2	= new Line2(p3, p4);
			Cyg.Vector2 result	= new Cyg.Vector2(0, 0);
			#endregion // Variable declaration

			#region If the 'two' lines are parallel...
			// This is the 2D cross product of the two direction vectors; when it is near zero the
			// lines are parallel or collinear, and overlapping collinear segments are also
			// reported as no hit.
			if (Cyg.Util.Abs((p1.x - p2.x) * (p3.y - p4.y) - (p1.y - p2.y) * (p3.x - p4.x)) < EPS)
			{
				return new LineIntersectionResult(false, result, LineIntersectionType.None);
			}
			#endregion // If the 'two' lines are parallel...

			#region If the first line is parallel to the y-axis
			// Vertical and horizontal lines are handled first to avoid dividing by a zero x or y
			// difference in the slope formula.
			if (Cyg.Util.Abs(p1.x - p2.x) < EPS)
			{
				result.x = p1.x;
				// This branch is the case where line 2 is horizontal; line 2 cannot also be
				// vertical, because the parallel test above has already returned.
				if (Cyg.Util.Abs(p4.y - p3.y) < EPS)
				{
					result.y = p3.y;
				}
				else
				{
					result.y = (result.x - p3.x) * (p4.y - p3.y) / (p4.x - p3.x) + p3.y;
				}
			}
			#endregion // If the first line is parallel to the y-axis

			#region If the second line is parallel to the y-axis
			else if (Cyg.Util.Abs(p3.x - p4.x) < EPS)
			{
				result.x = p3.x;
				if (Cyg.Util.Abs(p2.y - p1.y) < EPS)
				{
					result.y = p1.y;
				}
				else
				{
					result.y = (result.x - p1.x) * (p2.y - p1.y) / (p2.x - p1.x) + p1.y;
				}
			}
			#endregion // If the second line is parallel to the y-axis

			#region If the first line is parallel to the x-axis
			else if (Cyg.Util.Abs(p1.y - p2.y) < EPS)
			{
				result.y = p1.y;
				if (Cyg.Util.Abs(p4.x - p3.x) < EPS)
				{
					result.x = p3.x;
				}
				else
				{
					result.x = (result.y - p3.y) * (p4.x - p3.x) / (p4.y - p3.y) + p3.x;
				}
			}
			#endregion // If the first line is parallel to the x-axis

			#region If the second line is parallel to the x-axis
			else if (Cyg.Util.Abs(p3.y - p4.y) < EPS)
			{
				result.y = p3.y;
				if (Cyg.Util.Abs(p2.x - p1.x) < EPS)
				{
					result.x = p1.x;
				}
				else
				{
					result.x = (result.y - p1.y) * (p2.x - p1.x) / (p2.y - p1.y) + p1.x;
				}
			}
			#endregion // If the second line is parallel to the x-axis

			#region If no line is parallel to the x and y axis
			else
			{
				// Alpha and beta are the slopes of the two lines; both are finite, because
				// vertical lines were handled above.
				double alpha = (p1.y - p2.y)/(p1.x - p2.x);
				double beta  = (p3.y - p4.y)/(p3.x - p4.x);

				if ((alpha - beta) == 0)
				{
					return new LineIntersectionResult(false, new Cyg.Vector2(0, 0), LineIntersectionType.None);
				}

				// This solves alpha*(x - p1.x) + p1.y = beta*(x - p3.x) + p3.y for x.
				result.x = (alpha * p1.x - beta * p3.x + p3.y - p1.y) / (alpha - beta);
				result.y = alpha * (result.x - p1.x) + p1.y;
			}
			#endregion // If no line is parallel to the x and y axis

			#region Determine the type of the intersection
			// The result is computed for the infinite lines; OnLineSegment then decides whether
			// the point lies within each segment.
			LineIntersectionResult retVal =
				new LineIntersectionResult(true, result, LineIntersectionType.Outside);
			if (line1.OnLineSegment(result))
			{
				retVal.Type = LineIntersectionType.InsideLine1;
				if (line2.OnLineSegment(result))
				{
					retVal.Type = LineIntersectionType.InsideBoth;
				}
			}
			else if (line2.OnLineSegment(result))
			{
				retVal.Type = LineIntersectionType.InsideLine2;
			}
			#endregion // Determine the type of the intersection
			return retVal;
		}

		/// <summary>
		/// Calculates the intersection of two lines.
		/// </summary>
		public static LineIntersectionResult IntersectionTwoLines(Line2 line1,
			Line2 line2)
		{
			return (Intersection2.IntersectionTwoLines(
				line1.p1, line1.p2, line2.p1, line2.p2));
		}

		/// <summary>
		/// Calculates whether two polygons overlap.
		/// </summary>
		/// <param name="p1">First polygon.</param>
		/// <param name="p2">The polygon to test intersection with.</param>
		/// <remarks>
		/// <para>
		/// Polygons must be given in a clockwise order.
		/// </para>
		/// <para>
		/// This intersection test checks only the overlappings between the edges.
		/// If you want to test all possibilities (e.g. if p1 is contained completely
		/// in p2) please use RelationTwoPolygons.
		/// </para>
		/// </remarks>
		public static bool IntersectionTwoPolygons(Poly2 p1, Poly2 p2)
		{
			#region Argument check
			if ((p1 == null) || (p2 == null))
			{
				return false;
			}
			#endregion // Argument check

			LineIntersectionResult liRes
				= new LineIntersectionResult(false, new Cyg.Vector2(0, 0), LineIntersectionType.None);
			// The index wraps around so that the edge from the last point back to the first is
			// also tested.
			for (int i = 0; i < p1.PointCount; ++i)
			{
				int j = i + 1;
				if (j >= p1.PointCount)
				{
					j = 0;
				}
				for (int k = 0; k < p2.PointCount; ++k)
				{
					int l = k + 1;
					if (l >= p2.PointCount)
					{
						l = 0;
					}
					liRes = Intersection2.IntersectionTwoLines(
						p1.Points[i], p1.Points[j],
						p2.Points[k], p2.Points[l]);
					// Only a crossing within both edges counts. Edges that are collinear and
					// overlap are reported as parallel and are not found.
					if (liRes.Hit && liRes.Type == LineIntersectionType.InsideBoth)
					{
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Calculates the relation of two given polygons and returns
		/// them in a value of PolyRelationType.
		/// </summary>
		/// <param name="p1">First polygon.</param>
		/// <param name="p2">The polygon to test intersection with.</param>
		/// <returns>
		/// The type of relation.
		/// </returns>
		/// <remarks>
		/// <para>
		/// Polygons must be given in a clockwise order.
		/// </para>
		/// </remarks>
		public static PolyRelationType RelationTwoPolygons(Poly2 p1, Poly2 p2)
		{
			if ((p1 == null) || (p2 == null))
			{
				return PolyRelationType.None;
			}
			if (IntersectionTwoPolygons(p1, p2) == true)
			{
				return PolyRelationType.Intersection;
			}
			// Only the first vertex of each polygon is tested, which is enough once no edges
			// cross. The polygons must be non-empty here, because Points[0] is read.
			if (p2.IsPointInside(p1.Points[0]))
			{
				return PolyRelationType.P1InsideP2;
			}
			if (p1.IsPointInside(p2.Points[0]))
			{
				return PolyRelationType.P2InsideP1;
			}
			return PolyRelationType.None;
		}
		#endregion // Class methods start here
	}
}
