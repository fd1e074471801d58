/*
 * Joins walls whose outlines meet by editing the segment lists of their four sides in place, then
 * rebuilding each wall's edges from those segments. JoinMeetingWalls handles one pair. For a wall
 * that touches at an end, it trims the closing segment there. For a wall touched in its middle, it
 * splits one side segment in two. It then links the two chosen segments either with
 * UpdateIntersection (parallel walls) or through an intersection point from
 * ValidateCreateUnionSegments and UpdateLine. JoinWallChain walks a ring of walls by angle and
 * joins each neighbouring pair. JoinWithEachWall joins one wall with a whole list and drops its
 * segments covered by the others. The remaining helpers pick wall pairs, test angles and fixed
 * links, and classify where walls touch.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using System;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// Returns true when a join was made, or in the mixed-Between branch with apply false, when
        /// one would be. apply is read only inside the handleBetween branch; otherwise the segment
        /// lists are edited whatever its value. Side indices 0 to 3 select wall.WallSides
        /// throughout, and the caller is expected to rebuild edges after a true result, as
        /// JoinWallChain does.
        /// </summary>
        private static bool JoinMeetingWalls(BaseWall wall, BaseWall other, IntersectionLocation wallLocation, IntersectionLocation otherLocation, bool apply, bool handleBetween)
        {
            WallSegment wallLine = null;
            WallSegment otherLine = null;
            if (handleBetween)
            {
                // Entered only when exactly one of the two locations is Between, that is, one
                // wall's end meets the other's middle.
                if ((wallLocation == IntersectionLocation.Between && otherLocation != IntersectionLocation.Between) || (otherLocation == IntersectionLocation.Between && wallLocation != IntersectionLocation.Between))
                {
                    if (!apply)
                    {
                        return true;
                    }
                    UpdateWinIntersection(wall, other);
                    UpdateWinIntersection(other, wall);
                    // The joined wall is the one touching with its end. For example, wall at End
                    // and other at Between gives joinedWall = wall and joinedLocation = End.
                    BaseWall joinedWall = otherLocation == IntersectionLocation.Between ? wall : other;
                    IntersectionLocation joinedLocation = otherLocation == IntersectionLocation.Between ? wallLocation : otherLocation;
                    int lastSide;
                    int firstSide;
                    // A Beginning end trims the tail of side 2 and the head of side 0; an End
                    // trims the tail of side 0 and the head of side 2. Any other location returns
                    // true with nothing trimmed.
                    switch (joinedLocation)
                    {
                        case IntersectionLocation.Beginning:
                            lastSide = 2;
                            firstSide = 0;
                            break;

                        case IntersectionLocation.End:
                            lastSide = 0;
                            firstSide = 2;
                            break;

                        default:
                            return true;
                    }
                    var lastSegments = joinedWall.WallSides[lastSide].Segments;
                    // At least two segments are required, so a side is never emptied. The last
                    // segment is dropped only when its start coincides with the previous segment's
                    // end, i.e. it continues the chain.
                    if (lastSegments.Count >= 2)
                    {
                        WallSegment lastSegment = lastSegments[lastSegments.Count - 1];
                        WallSegment previousSegment = lastSegments[lastSegments.Count - 2];
                        if (lastSegment.p1.NearEqual(previousSegment.p2))
                        {
                            lastSegments.Remove(lastSegment);
                        }
                    }
                    var firstSegments = joinedWall.WallSides[firstSide].Segments;
                    // Mirror of the step above for the head of the other side: the first segment
                    // goes only when its end coincides with the next segment's start.
                    if (firstSegments.Count >= 2)
                    {
                        WallSegment firstSegment = firstSegments[0];
                        WallSegment nextSegment = firstSegments[1];
                        if (firstSegment.p2.NearEqual(nextSegment.p1))
                        {
                            firstSegments.Remove(firstSegment);
                        }
                    }
                    joinedWall.BuildEdgesFromSegments(false);
                    return true;
                }
            }
            // Filled by reference from ValidateCreateUnionSegments near the end of the method and
            // then handed to UpdateLine.
            Vector2 intersection = new Vector2();
            // Walls count as parallel when their directions match within Tolerance, in either sense.
            bool parallel = wall.Direction.NearEqual(other.Direction, Tolerance) || wall.Direction.NearEqual(other.Direction.Inverted(), Tolerance);
            // When one wall is touched in its middle, boundary holds the other wall's end segment;
            // it decides which side of the middle wall is split and which candidate lies nearer.
            Line2 boundary = null;
            WallSegment divided = null;
            switch (wallLocation)
            {
                case IntersectionLocation.Beginning:
                    // At a Beginning, the side-2 end segment is the one to extend. The side-3
                    // segment that starts at its p2 is removed, unless the walls are parallel and
                    // that segment's p2 lies outside the other wall's outline, in which case it is
                    // kept.
                    wallLine = GetTopBottomSegment(wall, 2, false);
                    if (wallLine != null)
                    {
                        foreach (WallSegment segment in wall.WallSides[3].Segments)
                        {
                            if (segment.p1.NearEqual(wallLine.p2))
                            {
                                // Traced: not parallel gives removal; parallel with p2 inside
                                // gives removal; parallel with p2 outside breaks and keeps the
                                // segment.
                                if (!parallel || !other.TopViewEdgesIntersected.IsPointInside(segment.p2, false, false))
                                {
                                    if (parallel)
                                    {
                                        break;
                                    }
                                }
                                wall.WallSides[3].Segments.Remove(segment);
                                break;
                            }
                        }
                    }
                    break;

                case IntersectionLocation.End:
                    // Same rule for an End: side 0 is extended, and the side-1 segment starting at
                    // its p2 is the candidate for removal.
                    wallLine = GetTopBottomSegment(wall, 0, false);
                    if (wallLine != null)
                    {
                        foreach (WallSegment segment in wall.WallSides[1].Segments)
                        {
                            if (segment.p1.NearEqual(wallLine.p2))
                            {
                                if (!parallel || !other.TopViewEdgesIntersected.IsPointInside(segment.p2, false, false))
                                {
                                    if (parallel)
                                    {
                                        break;
                                    }
                                }
                                wall.WallSides[1].Segments.Remove(segment);
                                break;
                            }
                        }
                    }
                    break;

                // The other wall's end meets this wall's middle. One side segment of this wall is
                // found and split so that only part of it is later adjusted.
                case IntersectionLocation.Between:
                    switch (otherLocation)
                    {
                        case IntersectionLocation.Beginning:
                            // For the other wall's Beginning, the boundary is its side-0 end
                            // segment. Side 0 of this wall is tried first; side 2 is used when
                            // nothing is found or boundary.p2 lies to the left of the side-0 hit.
                            boundary = GetTopBottomSegment(other, 0, true);
                            wallLine = GetSegment(wall, 0, boundary);
                            if (wallLine == null || wallLine.OnLeftSide(boundary.p2))
                            {
                                wallLine = GetSegment(wall, 2, boundary);
                            }
                            // Fallback using the extra true argument on both sides. The candidate
                            // nearer to boundary.p1 wins, and ties go to side 0. For example,
                            // distances 0.3 and 0.5 pick the side-0 candidate; if only one
                            // candidate exists, it is used.
                            if (wallLine == null)
                            {
                                WallSegment firstCandidate = GetSegment(wall, 0, boundary, true);
                                WallSegment secondCandidate = GetSegment(wall, 2, boundary, true);
                                if (firstCandidate != null && secondCandidate != null)
                                {
                                    double firstDistance = firstCandidate.GetDistanceTo(boundary.p1);
                                    double secondDistance = secondCandidate.GetDistanceTo(boundary.p1);
                                    if (firstDistance <= secondDistance)
                                    {
                                        wallLine = firstCandidate;
                                    }
                                    else
                                    {
                                        wallLine = secondCandidate;
                                    }
                                }
                                else if (firstCandidate != null && secondCandidate == null)
                                {
                                    wallLine = firstCandidate;
                                }
                                else if (firstCandidate == null && secondCandidate != null)
                                {
                                    wallLine = secondCandidate;
                                }
                            }
                            if (wallLine != null)
                            {
                                // The split is a copy with the same endpoints, inserted directly
                                // after wallLine in its own side list and linked to wallLine's
                                // former Next. Only the copy carries Divided = true, so the two
                                // halves can be told apart.
                                divided = new WallSegment(wallLine.WallSide, wallLine.p1, wallLine.p2);
                                wallLine.Divided = false;
                                divided.Divided = true;
                                LinkSegments(divided, wallLine.Next);
                                int index = wall.WallSides[(int)wallLine.WallSide.Location].Segments.IndexOf(wallLine);
                                wall.WallSides[(int)wallLine.WallSide.Location].Segments.Insert(index + 1, divided);
                            }
                            break;

                        case IntersectionLocation.End:
                            // Mirror for the other wall's End. The boundary is its side-2 end
                            // segment, the left-side test uses boundary.p1, and the fallback
                            // measures distances to boundary.p2.
                            boundary = GetTopBottomSegment(other, 2, true);
                            wallLine = GetSegment(wall, 0, boundary);
                            if (wallLine == null || wallLine.OnLeftSide(boundary.p1))
                            {
                                wallLine = GetSegment(wall, 2, boundary);
                            }
                            if (wallLine == null)
                            {
                                WallSegment firstCandidate = GetSegment(wall, 0, boundary, true);
                                WallSegment secondCandidate = GetSegment(wall, 2, boundary, true);
                                if (firstCandidate != null && secondCandidate != null)
                                {
                                    double firstDistance = firstCandidate.GetDistanceTo(boundary.p2);
                                    double secondDistance = secondCandidate.GetDistanceTo(boundary.p2);
                                    if (firstDistance <= secondDistance)
                                    {
                                        wallLine = firstCandidate;
                                    }
                                    else
                                    {
                                        wallLine = secondCandidate;
                                    }
                                }
                                else if (firstCandidate != null && secondCandidate == null)
                                {
                                    wallLine = firstCandidate;
                                }
                                else if (firstCandidate == null && secondCandidate != null)
                                {
                                    wallLine = secondCandidate;
                                }
                            }
                            if (wallLine != null)
                            {
                                divided = new WallSegment(wallLine.WallSide, wallLine.p1, wallLine.p2);
                                wallLine.Divided = false;
                                divided.Divided = true;
                                LinkSegments(divided, wallLine.Next);
                                int index = wall.WallSides[(int)wallLine.WallSide.Location].Segments.IndexOf(wallLine);
                                wall.WallSides[(int)wallLine.WallSide.Location].Segments.Insert(index + 1, divided);
                            }
                            break;

                        // Both walls touched in their middles form a crossing. Only UpdateWinIntersection(wall, other)
                        // is applied and true is returned, with no trimming.
                        case IntersectionLocation.Between:
                            UpdateWinIntersection(wall, other);
                            return true;
                    }
                    break;
            }

            // Second pass, for the other wall, mirroring the first. Here a segment is matched when
            // its p2 meets otherLine.p1, and its p1 is tested against this wall's outline.
            switch (otherLocation)
            {
                case IntersectionLocation.Beginning:
                    // At a Beginning, the other wall's side-0 end segment is extended, and the
                    // side-3 segment ending at its p1 may be removed. As above, it is kept only
                    // for parallel walls whose test point lies outside.
                    otherLine = GetTopBottomSegment(other, 0, true);
                    if (otherLine != null)
                    {
                        foreach (WallSegment segment in other.WallSides[3].Segments)
                        {
                            if (segment.p2.NearEqual(otherLine.p1))
                            {
                                if (!parallel || !wall.TopViewEdgesIntersected.IsPointInside(segment.p1, false, false))
                                {
                                    if (parallel)
                                    {
                                        break;
                                    }
                                }
                                other.WallSides[3].Segments.Remove(segment);
                                break;
                            }
                        }
                    }
                    break;

                case IntersectionLocation.End:
                    // Same for the other wall's End: side 2 is extended and side 1 holds the
                    // candidate for removal.
                    otherLine = GetTopBottomSegment(other, 2, true);
                    if (otherLine != null)
                    {
                        foreach (WallSegment segment in other.WallSides[1].Segments)
                        {
                            if (segment.p2.NearEqual(otherLine.p1))
                            {
                                if (!parallel || !wall.TopViewEdgesIntersected.IsPointInside(segment.p1, false, false))
                                {
                                    if (parallel)
                                    {
                                        break;
                                    }
                                }
                                other.WallSides[1].Segments.Remove(segment);
                                break;
                            }
                        }
                    }
                    break;

                case IntersectionLocation.Between:
                    switch (wallLocation)
                    {
                        case IntersectionLocation.Beginning:
                            // This wall's Beginning end, through its side-2 segment, forms the
                            // boundary that locates the segment of the other wall to split.
                            boundary = GetTopBottomSegment(wall, 2, false);
                            // Side 2 is tried when side 0 finds nothing or the boundary end lies
                            // to its left.
                            otherLine = GetSegment(other, 0, boundary);
                            if (otherLine == null || otherLine.OnLeftSide(boundary.p2))
                            {
                                otherLine = GetSegment(other, 2, boundary);
                            }
                            if (otherLine == null)
                            {
                                WallSegment firstCandidate = GetSegment(other, 0, boundary, true);
                                WallSegment secondCandidate = GetSegment(other, 2, boundary, true);
                                if (firstCandidate != null && secondCandidate != null)
                                {
                                    double firstDistance = firstCandidate.GetDistanceTo(boundary.p1);
                                    double secondDistance = secondCandidate.GetDistanceTo(boundary.p1);
                                    if (firstDistance <= secondDistance)
                                    {
                                        otherLine = firstCandidate;
                                    }
                                    else
                                    {
                                        otherLine = secondCandidate;
                                    }
                                }
                                else if (firstCandidate != null && secondCandidate == null)
                                {
                                    otherLine = firstCandidate;
                                }
                                else if (firstCandidate == null && secondCandidate != null)
                                {
                                    otherLine = secondCandidate;
                                }
                            }
                            if (otherLine != null)
                            {
                                divided = new WallSegment(otherLine.WallSide, otherLine.p1, otherLine.p2);
                                otherLine.Divided = false;
                                divided.Divided = true;
                                LinkSegments(divided, otherLine.Next);
                                int index = other.WallSides[(int)otherLine.WallSide.Location].Segments.IndexOf(otherLine);
                                // Unlike the split of this wall, the copy is inserted at
                                // otherLine's own index, so it sits before otherLine in the list.
                                other.WallSides[(int)otherLine.WallSide.Location].Segments.Insert(index, divided);
                            }
                            break;

                        case IntersectionLocation.End:
                            // Mirror for this wall's End: boundary from its side-0 segment, left
                            // test on boundary.p1, fallback distances to boundary.p2.
                            boundary = GetTopBottomSegment(wall, 0, false);
                            otherLine = GetSegment(other, 0, boundary);
                            if (otherLine == null || otherLine.OnLeftSide(boundary.p1))
                            {
                                otherLine = GetSegment(other, 2, boundary);
                            }
                            if (otherLine == null)
                            {
                                WallSegment firstCandidate = GetSegment(other, 0, boundary, true);
                                WallSegment secondCandidate = GetSegment(other, 2, boundary, true);
                                if (firstCandidate != null && secondCandidate != null)
                                {
                                    double firstDistance = firstCandidate.GetDistanceTo(boundary.p2);
                                    double secondDistance = secondCandidate.GetDistanceTo(boundary.p2);
                                    if (firstDistance <= secondDistance)
                                    {
                                        otherLine = firstCandidate;
                                    }
                                    else
                                    {
                                        otherLine = secondCandidate;
                                    }
                                }
                                else if (firstCandidate != null && secondCandidate == null)
                                {
                                    otherLine = firstCandidate;
                                }
                                else if (firstCandidate == null && secondCandidate != null)
                                {
                                    otherLine = secondCandidate;
                                }
                            }
                            if (otherLine != null)
                            {
                                divided = new WallSegment(otherLine.WallSide, otherLine.p1, otherLine.p2);
                                otherLine.Divided = false;
                                divided.Divided = true;
                                LinkSegments(divided, otherLine.Next);
                                int index = other.WallSides[(int)otherLine.WallSide.Location].Segments.IndexOf(otherLine);
                                other.WallSides[(int)otherLine.WallSide.Location].Segments.Insert(index, divided);
                            }
                            break;

                        case IntersectionLocation.Between:
                            UpdateWinIntersection(wall, other);
                            return true;
                    }
                    break;
            }

            // A join needs a segment from each wall; any case that found none ends here with false
            // and no further change, though removals or splits already made above stay in place.
            if (wallLine == null || otherLine == null)
            {
                return false;
            }
            // Parallel walls have no usable crossing point, so the two segments are joined by
            // location alone.
            if (parallel)
            {
                UpdateIntersection(wallLine, otherLine, wallLocation, otherLocation);
                return true;
            }
            // Segments shorter than 0.00001 are rejected before their directions are normalized.
            if (wallLine.Length < 0.00001)
            {
                return false;
            }

            if (otherLine.Length < 0.00001)
            {
                return false;
            }
            Vector2 wallDirection = wallLine.p2.SubtractNormalized(wallLine.p1);
            Vector2 otherDirection = otherLine.p2.SubtractNormalized(otherLine.p1);
            // The true variant is tried first; the false variant is tried only if it fails.
            // Whichever succeeds first supplies the intersection applied by UpdateLine.
            if (ValidateCreateUnionSegments(wallLine, otherLine, wallDirection, otherDirection, true, ref intersection))
            {
                UpdateLine(wallLine, otherLine, intersection);
                return true;
            }
            if (ValidateCreateUnionSegments(wallLine, otherLine, wallDirection, otherDirection, false, ref intersection))
            {
                UpdateLine(wallLine, otherLine, intersection);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Closes a ring of walls around one junction, starting at wall's given end. The caller's
        /// list is changed in place: wall is inserted at index 0. Nothing happens when the list is
        /// null or holds at most one wall, and that check runs before the insertion.
        /// </summary>
        private static void JoinWallChain(BaseWall wall, IntersectionLocation location, BaseObjectCollList walls)
        {
            if (walls == null || walls.Count <= 1)
            {
                return;
            }
            walls.Insert(0, wall);
            BaseObjectCollList visited = new BaseObjectCollList();
            BaseWall current = wall;
            BaseWall start = current;
            BaseWall next = null;
            IntersectionLocation currentLocation = location;
            IntersectionLocation nextLocation = IntersectionLocation.None;
            // count caps the walk at walls.Count + 1 joins, with wall included in the count. For
            // example, three listed walls plus wall give a Count of 4, so the loop breaks after
            // the fifth join if it has not returned to start.
            int count = 0;
            do
            {
                // The next wall is chosen by angle among the list, excluding walls in visited. A
                // null result ends the walk without closing the ring.
                next = FindNextWallByAngle(current, currentLocation, walls, visited, true);
                if (next == null)
                {
                    break;
                }
                nextLocation = GetWallIntersectionLocation(next, current);
                // Joined with handleBetween false, so the mixed end-to-middle trimming branch is
                // skipped. Edges are rebuilt for both walls only when the join succeeds.
                if (JoinMeetingWalls(current, next, currentLocation, nextLocation, true, false))
                {
                    current.BuildEdgesFromSegments(false);
                    next.BuildEdgesFromSegments(false);
                }
                if (count == 0)
                {
                    // Only after the first join is the start wall taken out of visited, so it can
                    // be reached again and end the do-while at current == start.
                    visited.Remove(current);
                }
                count++;
                if (count > walls.Count)
                {
                    break;
                }
                current = next;
                currentLocation = nextLocation;
            }
            while (current != start);
            {
                // After the walk, every wall in the list, wall included, has the segment lists of
                // all four sides passed to CleanUpWallSegmentLength.
                foreach (BaseWall item in walls)
                {
                    for (int side = 0; side < 4; side++)
                    {
                        CleanUpWallSegmentLength(item.WallSides[side].Segments);
                    }
                }
            }
        }

        /// <summary>
        /// Joins wall with every wall in the list and then drops the parts of wall's sides that are
        /// covered by them. The caller's list is changed: room-dividing walls that IntersectCrossingWalls matches in a
        /// crossing are removed from it first.
        /// </summary>
        private static void JoinWithEachWall(BaseWall wall, BaseObjectCollList walls)
        {
            BaseObjectCollList removed = new BaseObjectCollList();
            {
                foreach (BaseWall other in walls)
                {
                    // Crossing handling is limited to pairs where at least one wall is a
                    // DivideRoomWall and GetWallIntersectionLocation(other, wall) reports Between.
                    if (GetWallIntersectionLocation(other, wall) == IntersectionLocation.Between)
                    {
                        if (wall is DivideRoomWall || other is DivideRoomWall)
                        {
                            if (IntersectCrossingWalls(wall, IntersectionLocation.Between, other, IntersectionLocation.Between))
                            {
                                removed.Add(other);
                            }
                        }
                    }
                }
            }
            {
                // Matched walls are removed after the scan, not while walls is being enumerated.
                foreach (BaseWall other in removed)
                {
                    walls.Remove(other);
                }
            }
            bool intersected = false;
            {
                // UpdateWinIntersection runs in both directions for every remaining wall, so
                // intersected is true whenever the list is non-empty after the removals.
                foreach (BaseWall other in walls)
                {
                    IntersectionLocation location = GetWallIntersectionLocation(other, wall);
                    UpdateWinIntersection(wall, other);
                    UpdateWinIntersection(other, wall);
                    intersected = true;
                }
            }
            if (intersected)
            {
                // Each side is scanned for segments that the other walls cover. The midpoint must
                // lie inside some other wall's outline (both flags false), and each endpoint must
                // lie inside some outline (both flags true). The three tests may be met by
                // different walls. For example, a start inside wall A with the midpoint and end
                // inside wall B is enough to drop the segment.
                for (int side = 0; side < 4; side++)
                {
                    // Segments are collected first and removed in a second loop, so the side's
                    // list is not changed while it is being enumerated.
                    WallSegmentList toRemove = new WallSegmentList();
                    {
                        foreach (WallSegment segment in wall.WallSides[side].Segments)
                        {
                            Vector2 midPoint = segment.p1.MidPoint(segment.p2);
                            bool startInside = false;
                            bool endInside = false;
                            bool midInside = false;
                            {
                                foreach (BaseWall other in walls)
                                {
                                    if (other.TopViewEdgesIntersected.IsPointInside(midPoint, false, false))
                                    {
                                        midInside = true;
                                    }
                                    if (other.TopViewEdgesIntersected.IsPointInside(segment.p1, true, true))
                                    {
                                        startInside = true;
                                    }
                                    if (other.TopViewEdgesIntersected.IsPointInside(segment.p2, true, true))
                                    {
                                        endInside = true;
                                    }
                                }
                            }
                            // Non-short-circuit & is used, but all three flags are plain booleans
                            // already computed, so the result equals &&.
                            if (midInside & startInside & endInside)
                            {
                                toRemove.Add(segment);
                            }
                        }
                    }
                    {
                        foreach (WallSegment segment in toRemove)
                        {
                            wall.WallSides[side].Segments.Remove(segment);
                        }
                    }
                }
            }
            // Rebuilt unconditionally, including when the list was empty and no segment was
            // removed.
            wall.BuildEdgesFromSegments(false);
        }

        /// <summary>
        /// True when every pair of walls has a direction angle difference near 0, π/2, π, 3π/2, 2π
        /// or 3π, within 0.001. Empty and single-wall lists give true. For example, angles 0.2 and
        /// 1.7708 differ by 1.5708, which is accepted as π/2, while a difference of 0.8 returns
        /// false at once.
        /// </summary>
        private static bool AreAllAtRightAngles(BaseObjectCollList walls)
        {
            {
                foreach (BaseWall first in walls)
                {
                    {
                        foreach (BaseWall second in walls)
                        {
                            if (first != second)
                            {
                                double angle = Util.Abs(first.Direction.Angle - second.Direction.Angle);
                                if (!Util.NearZero(angle, 0.001))
                                {
                                    if (!Util.NearEqual(angle, Math.PI / 2, 0.001))
                                    {
                                        if (!Util.NearEqual(angle, Math.PI, 0.001))
                                        {
                                            if (!Util.NearEqual(angle, Math.PI * 2, 0.001))
                                            {
                                                if (!Util.NearEqual(angle, Math.PI * 3, 0.001) && !Util.NearEqual(angle, Math.PI * 3 / 2, 0.001))
                                                {
                                                    return false;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Finds the first ordered pair, scanning i then j, in which each wall has a location other
        /// than None relative to the other. When no pair qualifies, both indices stay -1 and false
        /// is returned.
        /// </summary>
        private static bool FindMutuallyLocatedPair(BaseObjectCollList walls, out int firstIndex, out int secondIndex)
        {
            firstIndex = -1;
            secondIndex = -1;
            for (int i = 0; i < walls.Count; i++)
            {
                BaseWall first = (BaseWall)walls[i];
                for (int j = 0; j < walls.Count; j++)
                {
                    BaseWall second = (BaseWall)walls[j];
                    if (first != second)
                    {
                        IntersectionLocation firstLocation = GetWallIntersectionLocation(first, second);
                        IntersectionLocation secondLocation = GetWallIntersectionLocation(second, first);
                        if (firstLocation != IntersectionLocation.None && secondLocation != IntersectionLocation.None)
                        {
                            firstIndex = i;
                            secondIndex = j;
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Picks two walls in four stages, returning at the first success. First, the thickest wall
        /// is paired with the first other wall of near-equal thickness and matching layer widths.
        /// Next, any pair with matching layer widths. Then, any pair of near-equal thickness. Last,
        /// the thickest wall and the thickest strictly thinner one. Indices are -1 when false is
        /// returned.
        /// </summary>
        private static bool PickPairByThickness(BaseObjectCollList walls, out int firstIndex, out int secondIndex)
        {
            firstIndex = -1;
            secondIndex = -1;
            BaseWall first = null;
            BaseWall second = null;
            // Starting at 0 means only a positive thickness can be chosen, and ties keep the
            // earliest index. If every thickness is zero or less, this stage is skipped.
            double maxThickness = 0;
            for (int i = 0; i < walls.Count; i++)
            {
                first = (BaseWall)walls[i];
                if (first.Thickness > maxThickness)
                {
                    maxThickness = first.Thickness;
                    firstIndex = i;
                }
            }
            if (firstIndex >= 0)
            {
                first = (BaseWall)walls[firstIndex];
                for (int i = 0; i < walls.Count; i++)
                {
                    if (i != firstIndex)
                    {
                        second = (BaseWall)walls[i];
                        if (Util.NearEqual(first.Thickness, second.Thickness))
                        {
                            // Layer lists match when their counts are equal and each width at the
                            // same position is near equal. Two walls with no layers therefore
                            // always match.
                            if (first.LayoutProps.Layers.Count == second.LayoutProps.Layers.Count)
                            {
                                bool sameLayers = true;
                                for (int layer = 0; layer < first.LayoutProps.Layers.Count; layer++)
                                {
                                    if (!Util.NearEqual(first.LayoutProps.Layers[layer].Width, second.LayoutProps.Layers[layer].Width))
                                    {
                                        sameLayers = false;
                                        break;
                                    }
                                }
                                if (sameLayers)
                                {
                                    secondIndex = i;
                                    break;
                                }
                            }

                        }
                    }
                }
            }
            if (firstIndex >= 0 && secondIndex >= 0)
                return true;
            // Second stage: thickness is ignored and the first pair by index with matching layer
            // widths wins.
            firstIndex = -1;
            secondIndex = -1;
            for (int i = 0; i < walls.Count; i++)
            {
                first = (BaseWall)walls[i];
                {
                    for (int j = 0; j < walls.Count; j++)
                    {
                        second = (BaseWall)walls[j];
                        if (first != second)
                        {
                            if (first.LayoutProps.Layers.Count == second.LayoutProps.Layers.Count)
                            {
                                bool sameLayers = true;
                                for (int layer = 0; layer < first.LayoutProps.Layers.Count; layer++)
                                {
                                    if (!Util.NearEqual(first.LayoutProps.Layers[layer].Width, second.LayoutProps.Layers[layer].Width))
                                    {
                                        sameLayers = false;
                                        break;
                                    }
                                }
                                if (sameLayers)
                                {
                                    firstIndex = i;
                                    secondIndex = j;
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            // Third stage: the first pair of near-equal thickness, regardless of layers.
            for (int i = 0; i < walls.Count; i++)
            {
                first = (BaseWall)walls[i];
                {
                    for (int j = 0; j < walls.Count; j++)
                    {
                        second = (BaseWall)walls[j];
                        if (first != second)
                        {
                            if (Util.NearEqual(first.Thickness, second.Thickness))
                            {
                                firstIndex = i;
                                secondIndex = j;
                                return true;
                            }
                        }
                    }
                }
            }
            // Last stage. For example, with thicknesses 0.3, 0.2 and 0.25 and no earlier match,
            // firstIndex is 0 (0.3) and secondIndex is 2 (0.25). Because the second wall must be
            // strictly thinner and above 0, a list whose walls are all equally thick, or all zero,
            // leaves secondIndex at -1 and gives false.
            firstIndex = -1;
            secondIndex = -1;
            double largestThickness = 0;
            for (int i = 0; i < walls.Count; i++)
            {
                first = (BaseWall)walls[i];
                if (first.Thickness > largestThickness)
                {
                    firstIndex = i;
                    largestThickness = first.Thickness;
                }
            }
            double secondThickness = 0;
            for (int i = 0; i < walls.Count; i++)
            {
                first = (BaseWall)walls[i];
                if (first.Thickness < largestThickness)
                {
                    if (first.Thickness > secondThickness)
                    {
                        secondIndex = i;
                        secondThickness = first.Thickness;
                    }
                }
            }
            if (firstIndex >= 0 && secondIndex >= 0)
                if (firstIndex != secondIndex)
                    return true;
            return false;
        }

        /// <summary>
        /// The beginning is tested before the end, so a wall that touches at both of its ends is
        /// reported as Beginning. Outlines that do not relate at all give None. Any other case is
        /// decided by DetermineLocation.
        /// </summary>
        private static IntersectionLocation GetLocationEndsFirst(BaseWall wall, BaseWall other)
        {
            if (IsEndConnected(wall, other, true))
            {
                return IntersectionLocation.Beginning;
            }

            if (IsEndConnected(wall, other, false))
            {
                return IntersectionLocation.End;
            }

            if (Intersection2.RelationTwoPolygons(wall.TopViewEdgesIntersected, other.TopViewEdgesIntersected) == Intersection2.PolyRelationType.PolyRelationTypeNone)
            {
                return IntersectionLocation.None;
            }

            return DetermineLocation(wall, other);
        }

        /// <summary>
        /// True when wall records an intersection at the given location with a wall absent from the
        /// list. Each stored guid is resolved through the wall's document. If the lookup yields no
        /// BaseWall, the as cast gives null, which counts as outside unless the list contains null.
        /// </summary>
        private static bool HasIntersectionOutsideList(BaseWall wall, IntersectionLocation location, BaseObjectCollList walls)
        {
            {
                foreach (IntersectionWall intersectionWall in wall.intersectedWalls)
                {
                    if (intersectionWall.Location == location)
                    {
                        BaseWall other = wall.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as BaseWall;
                        if (!walls.Contains(other))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// True only when the link is mutual: each wall names the other as its fixed intersected
        /// wall at its beginning or its end, in any combination. For example,
        /// wall.FixedIntersectedWallEnd == other together with other.FixedIntersectedWallBeginning
        /// == wall gives true, while a link held by one wall alone gives false.
        /// </summary>
        private static bool AreFixedToEachOther(BaseWall wall, BaseWall other)
        {
            bool wallFixed = false;
            bool otherFixed = false;
            if (wall.FixedIntersectedWallBeginning == other || wall.FixedIntersectedWallEnd == other)
            {
                wallFixed = true;
            }
            if (other.FixedIntersectedWallBeginning == wall || other.FixedIntersectedWallEnd == wall)
            {
                otherFixed = true;
            }
            if (wallFixed && otherFixed)
            {
                return true;
            }
            return false;
        }
    }
}
