using System.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// The helpers the obfuscated parts of this class (and parts of other versions) call under
	/// their own names, joined with the readable helpers that do the same work.
	/// </summary>
	public sealed partial class WallIntersector
	{
		#region Segments
		private static void AdjustWall(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }
		private static void HasIntersected(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }
		private static void RemoveIntersection(WallSegment previous, WallSegment next) { LinkSegments(previous, next); }
		private static bool SplitSegment(WallSegment previous, WallSegment next, Vector2 point) { return UpdateLine(previous, next, point); }
		private static WallSegment GetSegment(BaseWall wall, int side, bool first) { return GetTopBottomSegment(wall, side, first); }
		private static WallSegment FindSegment(BaseWall wall, int side, Vector2 p1, Vector2 p2) { return GetSegment(wall, side, p1, p2); }
		private static WallSegment CreateSegmentHead(WallSegment segment, BaseObjectCollList walls, bool startsAtEnd) { return FindNextWallSegment(segment, walls, startsAtEnd); }

		/// <summary>First (or last) segment of a wall side; a new corner-to-corner one, not yet in the side, when it has none.</summary>
		private static WallSegment GetOrCreateEndSegment(BaseWall wall, int side, bool first)
		{
			return GetTopBottomSegment(wall, side, first) ?? new WallSegment(wall.WallSides[side], wall.TopViewEdgesIntersected[side], wall.TopViewEdgesIntersected[(side + 1) % 4]);
		}

		/// <summary>Puts a segment made by GetOrCreateEndSegment into its wall side, first or last.</summary>
		private static void InsertEndSegment(WallSegment segment, BaseWall wall, int side, bool first)
		{
			if (first)
				wall.WallSides[side].Segments.Insert(0, segment);
			else
				wall.WallSides[side].Segments.Add(segment);
		}

		/// <summary>Links the segments of the list one after the other.</summary>
		private static void ConnectSegments(WallSegmentList segments)
		{
			for (int i = 0; i + 1 < segments.Count; i++)
				LinkSegments(segments[i], segments[i + 1]);
		}
		#endregion

		#region Walls
		private static IntersectionLocation HasIntersected(BaseWall wall, BaseWall other) { return GetWallIntersectionLocation(wall, other); }
		private static IntersectionLocation GetIntersectionLocation(BaseWall wall, BaseWall other) { return GetIntersectionLocationW1W2(wall, other, true); }
		private static void AddAffectedWalls(BaseWall wall, BaseObjectCollList walls) { AddToWallList(wall, walls); }
		private static void ApplyIntersectionLengths(BaseWall wall, bool includeLayout, BaseObjectCollList walls) { UpdateInnerEdge(wall, includeLayout, walls); }
		private static void ApplyIntersections(BaseWall wall, IntersectionLocation location, BaseObjectCollList walls) { JoinLinkedWalls(wall, location, walls); }
		private static void AdjustWall(BaseWall wall) { ConnectInnerSegments(wall, null); }

		/// <summary>Records in wall where other meets it (the stricter test first), replacing an older record.</summary>
		internal static void UpdateWinIntersection(BaseWall wall, BaseWall other)
		{
			IntersectionLocation location = GetIntersectionLocationW1W2(wall, other, true);
			if (location == IntersectionLocation.None)
				location = GetIntersectionLocationW1W2(wall, other, false);
			if (location == IntersectionLocation.None)
				return;
			wall.RemoveFromIntersectedWalls(other);
			wall.AddToIntersectedWalls(other, location);
		}
		#endregion

		#region Joins
		private static bool IntersectBothWallBetweenLocation(BaseWall wall, IntersectionLocation location, BaseWall other, IntersectionLocation otherLocation) { return IntersectCrossingWalls(wall, location, other, otherLocation); }
		private static bool Intersect_OneEndByOneBetween(BaseWall wall, IntersectionLocation location, BaseWall other, IntersectionLocation otherLocation) { return IntersectEndWithMiddle(wall, location, other, otherLocation); }
		private static bool Intersect_DivideRoomWall(BaseWall divideWall, IntersectionLocation divideLocation, BaseWall wall, IntersectionLocation location) { return Intersect_WallByDivideRoomWall(wall, location, divideWall, divideLocation); }
		internal static bool CrossDivideWalls(BaseWall wall, IntersectionLocation location, BaseWall other, IntersectionLocation otherLocation) { return IntersectDivideWallsCrossing(wall, location, other, otherLocation); }
		#endregion
	}
}
