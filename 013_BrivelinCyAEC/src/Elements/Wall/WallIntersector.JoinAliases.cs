using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// Join steps the readable parts of other versions of this class call and no file holds.
	/// </summary>
	public sealed partial class WallIntersector
	{
		#region Locations
		/// <summary>Where other meets wall, from their outlines (stricter test first).</summary>
		internal static IntersectionLocation GetIntersectionWith(BaseWall wall, BaseWall other) { return GetIntersectionLocationW1W2(wall, other, true); }
		private static IntersectionLocation GetIntersectionWith2(BaseWall wall, BaseWall other) { return GetIntersectionLocationW1W2(wall, other, false); }
		internal static IntersectionLocation GetNearIntersectionWith(BaseWall wall, BaseWall other) { return GetHitLocation(wall, other); }
		internal static IntersectionLocation GetIntersectionWith(BaseWall wall, BaseWall other, BaseObjectCollList walls, bool inRange) { return GetIntersectionLocation(wall, other, walls, inRange); }
		private static IntersectionLocation FindExistingIntersection(BaseWall wall, BaseWall other) { return GetWallIntersectionLocation(wall, other); }

		/// <summary>The end of wall that touches other: Beginning, End or None.</summary>
		private static IntersectionLocation CheckEndWithEnd(BaseWall wall, BaseWall other)
		{
			if (IsEndConnected(wall, other, true))
				return IntersectionLocation.Beginning;
			return IsEndConnected(wall, other, false) ? IntersectionLocation.End : IntersectionLocation.None;
		}

		/// <summary>True when the two outlines meet at all.</summary>
		internal static bool OutlinesMeet(BaseWall wall, BaseWall other)
		{
			return Intersection2.RelationTwoPolygons(wall.TopViewEdgesIntersected, other.TopViewEdgesIntersected) != Intersection2.PolyRelationType.None;
		}

		private static bool ValidateDividingBody(BaseWall wall, BaseWall other) { return ValidateWallIntersectionProps(wall, other); }

		/// <summary>Room-dividing walls divide no faces of the walls they meet.</summary>
		private static bool ApplyWallDividing(BaseWall wall, BaseWall other, BaseObjectCollList walls) { return wall is DivideRoomWall || other is DivideRoomWall; }

		private static bool IntersectionWithFixed(BaseWall wall, BaseWall other) { return wall.FixedIntersectedWallBeginning == other || wall.FixedIntersectedWallEnd == other; }
		private static bool isBuildObjComp(BaseWall wall, IntersectionLocation location, BaseObjectCollList walls) { return HasIntersectionOutsideList(wall, location, walls); }

		/// <summary>True when a segment of the long side runs on into another wall's outline.</summary>
		private static bool GetBlockNeighborIntersection(BaseWall wall, int side)
		{
			foreach (WallSegment segment in wall.WallSides[side].Segments)
				if (segment.Next.WallSide.Owner != wall || segment.Previous.WallSide.Owner != wall)
					return true;
			return false;
		}

		/// <summary>
		/// Finds a wall whose end cap (side 1 or 3) lies within the other wall's outline, and the
		/// side of the other wall its long face 0 crosses.
		/// </summary>
		private static bool SpecialWallIntersections(BaseWall wall, BaseWall other, out int side, out int otherSide)
		{
			side = otherSide = -1;
			Poly2 outline = wall.TopViewEdgesIntersected, otherOutline = other.TopViewEdgesIntersected;
			foreach (int cap in new int[] { 1, 3 })
				if (otherOutline.IsPointInside(outline[cap], true, true) && otherOutline.IsPointInside(outline[(cap + 1) % 4], true, true))
				{
					side = cap;
					break;
				}
			for (int j = 0; side >= 0 && j < 4; j++)
				if (Intersection2.IntersectionTwoLines(outline[0], outline[1], otherOutline[j], otherOutline[(j + 1) % 4]).Type == Intersection2.LineIntersectionType.InsideBoth)
				{
					otherSide = j;
					break;
				}
			return otherSide >= 0;
		}
		#endregion

		#region Joins
		private static bool Intersect_ParallelWalls(BaseWall wall, IntersectionLocation location, BaseWall other, IntersectionLocation otherLocation) { return IntersectingWallsAreAligned(wall, location, other, otherLocation); }
		private static bool Intersect_PerpendicularWalls(BaseWall wall, IntersectionLocation location, BaseWall other, IntersectionLocation otherLocation) { return WallsEndsMatch(wall, location, other, otherLocation); }
		internal static void JoinWallEndToSide(BaseWall wall, IntersectionLocation location, BaseWall endWall, IntersectionLocation endLocation) { IntersectEndWithMiddle(endWall, endLocation, wall, location); }

		/// <summary>Undoes the joint of two parallel walls meeting at their ends: both ends are squared again.</summary>
		private static bool UnIntersect_ParallelWall(BaseWall wall, IntersectionLocation location, BaseWall other, IntersectionLocation otherLocation)
		{
			if (location == IntersectionLocation.Between || otherLocation == IntersectionLocation.Between || location == IntersectionLocation.None || otherLocation == IntersectionLocation.None)
				return false;
			if (!wall.Direction.NearEqual(other.Direction, Tolerance) && !wall.Direction.NearEqual(other.Direction.Inverted(), Tolerance))
				return false;
			MakeSquareCorners(wall, location);
			MakeSquareCorners(other, otherLocation);
			return true;
		}

		/// <summary>Joins the wall again at one end with the walls recorded there; false when none is.</summary>
		internal static bool IntersectEnd(BaseWall wall, IntersectionLocation location)
		{
			foreach (IntersectionWall record in wall.intersectedWalls)
				if (record.Location == location)
				{
					JoinLinkedWalls(wall, location, new BaseObjectCollList());
					return true;
				}
			return false;
		}

		private static void UpdateIntersection(BaseWall wall, IntersectionLocation location) { JoinLinkedWalls(wall, location, new BaseObjectCollList()); }
		internal static void UpdateIntersection(BaseWall wall, BaseWall other, IntersectionLocation location, bool propagate) { RemoveRecordOf(other, wall, location); }
		private static void DetermineIntersectionLocation(BaseWall wall, IntersectionLocation location, bool block) { AdjustWall(wall, location, block); }
		#endregion

		#region Segments
		/// <summary>A copy of the segment placed beside it in its side (before it or after it).</summary>
		private static WallSegment cal_LAuxSegment(WallSegment segment, bool before)
		{
			WallSegment copy = new WallSegment(segment.WallSide, segment.p1, segment.p2, segment.MatID);
			int index = segment.WallSide.Segments.IndexOf(segment);
			segment.WallSide.Segments.Insert(before ? index : index + 1, copy);
			return copy;
		}

		/// <summary>Drops the segments that lie on the given face of the other wall (joined faces inside the joint).</summary>
		private static void removeUnused(WallSegmentList segments, WallSegment face)
		{
			for (int i = segments.Count - 1; i >= 0; i--)
				if (segments[i].p1.OnLineSegment(face.p1, face.p2, Tolerance) && segments[i].p2.OnLineSegment(face.p1, face.p2, Tolerance))
					segments.RemoveAt(i);
		}

		/// <summary>Drops the segments shorter than the tolerance.</summary>
		internal static void RemovePunctiformSegments(WallSegmentList segments)
		{
			for (int i = segments.Count - 1; i >= 0; i--)
				if (segments[i].p1.NearEqual(segments[i].p2, Tolerance))
					segments.RemoveAt(i);
		}

		/// <summary>
		/// Cuts the segments back to the wall's outline: an end inside it moves to where the
		/// segment crosses the outline; a segment wholly inside shrinks to a point.
		/// </summary>
		internal static void UpdateIntersection_M(BaseWall wall, WallSegmentList segments, bool edgesAreInside)
		{
			Poly2 outline = wall.TopViewEdgesIntersected;
			foreach (WallSegment segment in segments)
			{
				bool in1 = outline.IsPointInside(segment.p1, edgesAreInside, edgesAreInside);
				bool in2 = outline.IsPointInside(segment.p2, edgesAreInside, edgesAreInside);
				if (in1 && in2)
					segment.p2.CopyValuesFrom(segment.p1);
				else if (in1 || in2)
				{
					Vector2 inner = in1 ? segment.p1 : segment.p2, cut = null;
					foreach (Vector2 p in outline.IntersectLine(segment, true))
						if (cut == null || p.GetDistanceTo(inner) < cut.GetDistanceTo(inner))
							cut = p;
					if (cut != null)
						inner.CopyValuesFrom(cut);
				}
			}
		}
		#endregion
	}
}
