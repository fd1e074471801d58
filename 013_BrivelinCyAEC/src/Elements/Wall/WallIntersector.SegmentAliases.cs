using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// Segment helpers the parts of this class call under the names of other versions; each is
	/// this version's own helper (GetTopBottomSegment, GetTopBottomSegmentExtended, GetSegment,
	/// LinkSegments) or the join step its callers describe.
	/// </summary>
	public sealed partial class WallIntersector
	{
		/// <summary>First (or last) segment of a wall side; null when the side has none.</summary>
		private static WallSegment GetWallSegment(BaseWall wall, int side, bool first) { return GetTopBottomSegment(wall, side, first); }
		private static WallSegment getWallSegment(BaseWall wall, int side, bool first = false) { return GetTopBottomSegment(wall, side, first); }
		private static WallSegment FirstLastSegment(BaseWall wall, int side, bool first) { return GetTopBottomSegment(wall, side, first); }
		private static WallSegment GetEndSegment(BaseWall wall, int side, bool first) { return GetTopBottomSegment(wall, side, first); }
		private static WallSegment GetWallSegmentByLocation(BaseWall wall, int side, bool first) { return GetTopBottomSegment(wall, side, first); }

		/// <summary>First (or last) segment of a wall side, made corner to corner when the side is empty.</summary>
		private static WallSegment CreateLine(BaseWall wall, int side, bool first) { return GetTopBottomSegmentExtended(wall, side, first); }

		/// <summary>The segment of a wall side that holds the point, or null.</summary>
		private static WallSegment SegmentContainsPoint(BaseWall wall, int side, Vector2 point, bool acceptColinearLine) { return GetSegment(wall, side, point, acceptColinearLine); }

		/// <summary>Links previous to next in the outline (previous.Next = next).</summary>
		internal static void ConnectSegments(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }
		private static void ConnectSegment(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }
		private static void LinksSegments(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }
		private static void InitializeNeighborSegments(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }
		private static void ValidateNextSegment(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }

		/// <summary>
		/// Joins two segments at a point: previous now ends and next starts there, and they are
		/// linked. False when either is missing.
		/// </summary>
		private static bool UpdateLine(WallSegment previous, WallSegment next, Vector2 point)
		{
			if (previous == null || next == null || point == null)
				return false;
			Vector2 p = new Vector2(point);
			previous.p2.CopyValuesFrom(p);
			next.p1.CopyValuesFrom(p);
			LinkSegments(previous, next);
			return true;
		}

		/// <summary>
		/// Joins two segments whose end faces coincide: where their lines cross, at the crossing;
		/// where they run on (parallel), at the foot of the perpendicular from the middle of the
		/// gap onto each line.
		/// </summary>
		private static bool PerpLineToIntersection(WallSegment previous, WallSegment next)
		{
			if (previous == null || next == null)
				return false;
			Intersection2.LineIntersectionResult r = Intersection2.IntersectionTwoLines(previous, next);
			if (r.Hit)
				return UpdateLine(previous, next, r.IntersectionPoint);
			Vector2 mid = Vector2.MidPoint(previous.p2, next.p1);
			previous.p2.CopyValuesFrom(previous.PerpendicularPoint(mid));
			next.p1.CopyValuesFrom(next.PerpendicularPoint(mid));
			LinkSegments(previous, next);
			return true;
		}

		/// <summary>
		/// Joins two overlapping end faces: the face that goes on is cut where the other one
		/// ends on it (or the other way round), and the two are linked. False when either is
		/// missing.
		/// </summary>
		private static bool addWallJointSegment(WallSegment previous, WallSegment next)
		{
			if (previous == null || next == null)
				return false;
			if (!previous.p2.NearEqual(next.p1, Tolerance))
			{
				if (next.OnLineSegment(previous.p2, Tolerance))
					next.p1.CopyValuesFrom(previous.p2);
				else if (previous.OnLineSegment(next.p1, Tolerance))
					previous.p2.CopyValuesFrom(next.p1);
			}
			LinkSegments(previous, next);
			return true;
		}

		/// <summary>
		/// Relinks the wall's segments after a join: each segment is linked to the segment (of
		/// the wall itself first, then of the given walls) that starts where it ends.
		/// </summary>
		private static void ConnectInnerSegments(BaseWall wall, BaseObjectCollList walls)
		{
			if (wall == null || wall.WallSides == null || wall.WallSides.IsEmpty)
				return;
			for (int i = 0; i < 4; i++)
			{
				foreach (WallSegment segment in wall.WallSides[i].Segments)
				{
					WallSegment next = FollowingSegment(wall, segment);
					if (next == null && walls != null)
					{
						foreach (CyCore.BaseObject baseObject in walls)
						{
							BaseWall other = baseObject as BaseWall;
							if (other != null && other != wall && (next = FollowingSegment(other, segment)) != null)
								break;
						}
					}
					LinkSegments(segment, next);
				}
			}
		}

		private static WallSegment FollowingSegment(BaseWall wall, WallSegment segment)
		{
			if (wall.WallSides == null || wall.WallSides.IsEmpty)
				return null;
			for (int i = 0; i < 4; i++)
				foreach (WallSegment candidate in wall.WallSides[i].Segments)
					if (candidate != segment && candidate.p1.NearEqual(segment.p2, Tolerance))
						return candidate;
			return null;
		}
	}
}
