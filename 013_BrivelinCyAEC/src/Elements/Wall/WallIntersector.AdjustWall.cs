/*
 * Reshapes the top-view outline of walls where they meet, working on each wall's four WallSides
 * lists of linked WallSegments and on its corner polygons TopViewEdges and
 * TopViewEdgesIntersected. Side i runs from corner i to corner i+1, with side 3 closing back to
 * corner 0, so sides 3 and 1 are the beginning and end caps. GetHitLocation and
 * GetWallIntersectionLocation classify which end of a wall another wall meets. AdjustWall(wall0,
 * wall1, ...) then either joins the matching face segments of wall0 or re-records the intersection
 * on both walls. MakeSquareEnd, MakeSquareCorners and the other AdjustWall overloads rebuild caps
 * or merge face segments, then pass neighbouring segments head to tail to the two-segment
 * AdjustWall overload.
 */
#region Using

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

#endregion

namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// Looks on wall0's faces for segment0, the segment that follows wall1's left end segment,
        /// and segment1, the segment that precedes wall1's right end segment. The test uses either
        /// link direction or a near-equal shared point. If both are found they are merged;
        /// otherwise the intersection records may be rewritten.
        /// </summary>
        private static void AdjustWall(BaseWall wall0, BaseWall wall1, IntersectionLocation wall1HitLocation, bool bBuildOutline)
        {
            // A hit between the ends of wall1 leaves both walls unchanged.
            if (wall1HitLocation == IntersectionLocation.Between)
            {
                return;
            }

            WallSegment segment0 = null;
            WallSegment segment1 = null;

            // At wall1's beginning, the left end segment comes from side 2 and the right one from
            // side 0. The End branch below takes them from the opposite sides.
            if (wall1HitLocation == IntersectionLocation.Beginning)
            {
                WallSegment extendLeft = GetEndSegment(wall1, 2, false);
                WallSegment extendRight = GetEndSegment(wall1, 0, true);

                if (extendLeft == null || extendRight == null)
                {
                    return;
                }

                // Steps 0 and 2 only, so the cap sides 1 and 3 are never searched.
                for (int i = 0; i < 4; i = i + 2)
                {
                    foreach (WallSegment segment in wall0.WallSides[i].Segments)
                    {
                        if (segment.Next == extendRight)
                        {
                            segment1 = segment;
                        }

                        if (segment.Previous == extendLeft)
                        {
                            segment0 = segment;
                        }

                        // Catches a link that is set only from extendLeft's side, as long as the
                        // segment also starts where extendLeft ends.
                        if (segment.p1.NearEqual(extendLeft.p2))
                        {
                            if (extendLeft.Next == segment)
                            {
                                segment0 = segment;
                            }
                        }

                        if (segment.p2.NearEqual(extendRight.p1))
                        {
                            if (segment.Next == extendRight)
                            {
                                segment1 = segment;
                            }
                        }

                        // Both the inner and the outer check are needed: the first break only
                        // leaves the segment loop, and the second stops the side loop.
                        if (segment0 != null && segment1 != null)
                        {
                            break;
                        }
                    }
                    if (segment0 != null && segment1 != null)
                    {
                        break;
                    }
                }
            }

            // Mirrors the Beginning branch with the sides swapped, so the same matching rules
            // apply at wall1's far end.
            if (wall1HitLocation == IntersectionLocation.End)
            {
                WallSegment extendLeft = GetEndSegment(wall1, 0, false);
                WallSegment extendRight = GetEndSegment(wall1, 2, true);

                // Without both end segments of wall1 there is nothing to match, so both walls stay
                // as they are.
                if (extendLeft == null | extendRight == null)
                {
                    return;
                }

                for (int i = 0; i < 4; i = i + 2)
                {
                    foreach (WallSegment segment in wall0.WallSides[i].Segments)
                    {
                        if (segment.Next == extendRight)
                        {
                            segment1 = segment;
                        }
                        if (segment.Previous == extendLeft)
                        {
                            segment0 = segment;
                        }

                        if (segment.p1.NearEqual(extendLeft.p2))
                        {
                            if (extendLeft.Next == segment)
                            {
                                segment0 = segment;
                            }
                        }

                        if (segment.p2.NearEqual(extendRight.p1))
                        {
                            if (segment.Next == extendRight)
                            {
                                segment1 = segment;
                            }
                        }

                        if (segment0 != null)
                        {
                            if (segment1 != null)
                            {
                                break;
                            }
                        }
                    }
                    if (segment0 != null)
                    {
                        if (segment1 != null) break;
                    }
                }
            }

            // When no join is possible, outline building replaces the existing records between the
            // two walls with fresh ones. Outside outline building, nothing changes.
            if (segment0 == null || segment1 == null)
            {
                if (bBuildOutline)
                {
                    foreach (IntersectionWall iwall0 in wall0.intersectedWalls)
                    {
                        if (iwall0.WallGuid == wall1.ObjectGuid)
                        {
                            // The break right after Remove leaves the loop, so enumeration never
                            // continues over the changed collection. Only the first matching
                            // record is dropped.
                            wall0.intersectedWalls.Remove(iwall0);
                            break;
                        }
                    }
                    foreach (IntersectionWall iwall1 in wall1.intersectedWalls)
                    {
                        if (iwall1.WallGuid == wall0.ObjectGuid)
                        {
                            wall1.intersectedWalls.Remove(iwall1);
                            break;
                        }
                    }

                    // wall1 always records wall0 at the end that was hit.
                    if (wall1HitLocation == IntersectionLocation.Beginning)
                    {
                        wall1.AddToIntersectedWalls(wall0, IntersectionLocation.Beginning);
                    }
                    if (wall1HitLocation == IntersectionLocation.End)
                    {
                        wall1.AddToIntersectedWalls(wall0, IntersectionLocation.End);
                    }
                    // wall0's record depends on the face of whichever segment was found. For
                    // segment0, Right gives Beginning and Left gives End, and segment1 maps the
                    // other way round. Example: only segment1 found, on the Left face, so wall0
                    // records wall1 at Beginning. If neither segment was found, wall0 gets no
                    // record.
                    if (segment0 != null)
                    {
                        if (segment0.WallSide.Location == WallFaceLocation.Right)
                        {
                            wall0.AddToIntersectedWalls(wall1, IntersectionLocation.Beginning);
                        }
                        if (segment0.WallSide.Location == WallFaceLocation.Left)
                        {
                            wall0.AddToIntersectedWalls(wall1, IntersectionLocation.End);
                        }
                    }
                    if (segment1 != null)
                    {
                        if (segment1.WallSide.Location == WallFaceLocation.Right)
                        {
                            wall0.AddToIntersectedWalls(wall1, IntersectionLocation.End);
                        }
                        if (segment1.WallSide.Location == WallFaceLocation.Left)
                        {
                            wall0.AddToIntersectedWalls(wall1, IntersectionLocation.Beginning);
                        }
                    }
                }
                return;
            }
            // segment1 is stretched to end where segment0 ends, for example (0,0)-(2,0) becomes
            // (0,0)-(5,0) when segment0 ends at (5,0). The values are copied, so the points stay
            // separate objects. segment0.Next is read before segment0 leaves its list.
            segment1.p2.CopyValuesFrom(segment0.p2);
            AdjustWall(segment1, segment0.Next);
            segment0.WallSide.Segments.Remove(segment0);
        }

        /// <summary>
        /// Squares the given end back to the uncut corners, but only when
        /// GetBlockNeighborIntersection holds for both faces. In every other case the wall rebuilds
        /// its primal geometry instead and returns early, which also skips the
        /// TopViewEdgesIntersected copy at the bottom.
        /// </summary>
        private static void MakeSquareEnd(BaseWall wall, IntersectionLocation location, bool isAppendix)
        {
            WallSegment segmentL = null;
            WallSegment segmentR = null;

            switch (location)
            {
                case IntersectionLocation.Beginning:
                    if (GetBlockNeighborIntersection(wall, 0) && GetBlockNeighborIntersection(wall, 2))
                    {
                        segmentL = GetEndSegment(wall, 0, true);
                        segmentR = GetEndSegment(wall, 2, false);

                        // The face's end segment is kept and its start is moved to corner 0 if it
                        // is the only segment on the side, or if its other point lies on edge 0-1.
                        // Otherwise it is removed and the next end segment is moved instead.
                        if (wall.WallSides[0].Segments.Count == 1 || segmentL.p2.OnLineSegment(wall.TopViewEdges[0], wall.TopViewEdges[1], false))
                        {
                            segmentL.p1.CopyValuesFrom(wall.TopViewEdges[0]);
                        }
                        else
                        {
                            wall.WallSides[0].Segments.Remove(segmentL);
                            segmentL = GetEndSegment(wall, 0, true);
                            segmentL.p1.CopyValuesFrom(wall.TopViewEdges[0]);
                        }

                        // Same rule for side 2, checked against edge 2-3 and snapped to corner 3.
                        if (wall.WallSides[2].Segments.Count == 1 || segmentR.p1.OnLineSegment(wall.TopViewEdges[2], wall.TopViewEdges[3], false))
                        {
                            segmentR.p2.CopyValuesFrom(wall.TopViewEdges[3]);
                        }
                        else
                        {
                            wall.WallSides[2].Segments.Remove(segmentR);
                            segmentR = GetEndSegment(wall, 2, false);
                            segmentR.p2.CopyValuesFrom(wall.TopViewEdges[3]);
                        }

                        // The beginning cap is replaced by one segment from corner 3 to corner 0.
                        // It is then chained after segmentR and before segmentL, closing the
                        // outline around the corner.
                        wall.WallSides[3].Segments.Clear();
                        WallSegment segment = new WallSegment(wall.WallSides[3], wall.TopViewEdges[3], wall.TopViewEdges[0]);
                        wall.WallSides[3].Segments.Add(segment);
                        AdjustWall(segmentR, segment);
                        AdjustWall(segment, segmentL);
                    }
                    else
                    {
                        wall.BuildPrimalGeometry(false);
                        return;
                    }					
                    break;

                case IntersectionLocation.End:
                    if (GetBlockNeighborIntersection(wall, 0) && GetBlockNeighborIntersection(wall, 2))
                    {
                        // At the end, side 0's segment is snapped to corner 1 and side 2's segment
                        // to corner 2, and side 1 becomes the new cap.
                        segmentL = GetEndSegment(wall, 0, false);
                        segmentR = GetEndSegment(wall, 2, true);

                        if (wall.WallSides[0].Segments.Count == 1 ||
                            segmentL.p1.OnLineSegment(wall.TopViewEdges[0], wall.TopViewEdges[1], false))
                        {
                            segmentL.p2.CopyValuesFrom(wall.TopViewEdges[1]);
                        }
                        else
                        {
                            wall.WallSides[0].Segments.Remove(segmentL);
                            segmentL = GetEndSegment(wall, 0, false);
                            segmentL.p2.CopyValuesFrom(wall.TopViewEdges[1]);
                        }

                        if (wall.WallSides[2].Segments.Count == 1 ||
                            segmentR.p2.OnLineSegment(wall.TopViewEdges[2], wall.TopViewEdges[3], false))
                        {
                            segmentR.p1.CopyValuesFrom(wall.TopViewEdges[2]);
                        }
                        else
                        {
                            wall.WallSides[2].Segments.Remove(segmentR);
                            segmentR = GetEndSegment(wall, 2, true);
                            segmentR.p1.CopyValuesFrom(wall.TopViewEdges[2]);
                        }

                        wall.WallSides[1].Segments.Clear();
                        WallSegment segment = new WallSegment(wall.WallSides[1], wall.TopViewEdges[1], wall.TopViewEdges[2]);
                        wall.WallSides[1].Segments.Add(segment);
                        AdjustWall(segmentL, segment);
                        AdjustWall(segment, segmentR);
                    }
                    else
                    {
                        wall.BuildPrimalGeometry(false);
                        return;
                    }					
                    break;
            }			

            // Appendix walls keep their intersected outline. Other walls take the squared corners
            // as their intersected outline.
            if (!isAppendix)
            {
                wall.TopViewEdgesIntersected.CopyValuesFrom(wall.TopViewEdges);
            }
        }

        /// <summary>
        /// Like MakeSquareEnd, but without the neighbour check: it always rebuilds the cap for
        /// Beginning or End. It also cuts the face segments' links to segments outside the wall
        /// before chaining the new cap in.
        /// </summary>
        private static void MakeSquareCorners(BaseWall wall, IntersectionLocation location)
        {
            if (location == IntersectionLocation.None)
            {
                return;
            }

            WallSegment segmentL = null;
            WallSegment segmentR = null;

            switch (location)
            {
                case IntersectionLocation.Beginning:
                    // Corners 0 and 3 of the intersected outline are reset to the uncut corners,
                    // so only the beginning end loses its cut shape.
                    wall.TopViewEdgesIntersected[0].CopyValuesFrom(wall.TopViewEdges[0]);
                    wall.TopViewEdgesIntersected[3].CopyValuesFrom(wall.TopViewEdges[3]);

                    wall.WallSides[3].Segments.Clear();
                    WallSegment segment = new WallSegment(wall.WallSides[3], wall.TopViewEdges[3], wall.TopViewEdges[0]);
                    wall.WallSides[3].Segments.Add(segment);

                    // segmentR is taken before any removal, so it is the neighbour that preceded
                    // the original first segment of side 0.
                    segmentR = wall.WallSides[0].Segments[0].Previous;

                    WallSegment segmentOfLeft = wall.WallSides[0].Segments[0];
                    segmentOfLeft.p1.CopyValuesFrom(wall.TopViewEdges[0]);
                    // The direction is measured after the start has been moved. Example: with side
                    // direction (1,0) and the moved start at (5,0), a segment ending at (3,0)
                    // gives (-1,0), the inverted direction, so it is dropped. A segment is dropped
                    // this way only while another segment remains on the side.
                    Vector2 v1 = segmentOfLeft.p2.SubtractNormalized(segmentOfLeft.p1);

                    if (wall.WallSides[0].Segments.Count > 1)
                    {
                        if (v1.NearEqual(segmentOfLeft.WallSide.Direction.Inverted())|| segmentOfLeft.Length.NearZero())
                        {
                            wall.WallSides[0].Segments.Remove(segmentOfLeft);
                            segmentOfLeft = wall.WallSides[0].Segments[0];
                            segmentOfLeft.p1.CopyValuesFrom(wall.TopViewEdges[0]);
                        }
                    }

                    // Detaches side 0 from its outside neighbour in both directions, so the cap
                    // can become its only predecessor.
                    if (segmentR != null)
                    {
                        if (segmentR.Next == segmentOfLeft)
                        {
                            segmentR.Next = null;
                        }
                        wall.WallSides[0].Segments[0].Previous = null;
                    }

                    WallSegment segmentOfRight = wall.WallSides[2].Segments[wall.WallSides[2].Segments.Count - 1];
                    segmentOfRight.p2.CopyValuesFrom(wall.TopViewEdges[3]);
                    // segmentL is the last side-2 segment's outside neighbour, read after the end
                    // point has moved but before any removal.
                    segmentL = wall.WallSides[2].Segments[wall.WallSides[2].Segments.Count - 1].Next;

                    v1 = segmentOfRight.p2.SubtractNormalized(segmentOfRight.p1);

                    if (wall.WallSides[2].Segments.Count > 1)
                    {
                        if (v1.NearEqual(segmentOfRight.WallSide.Direction.Inverted()) || segmentOfRight.Length.NearZero())
                        {	
                            wall.WallSides[2].Segments.Remove(segmentOfRight);
                            segmentOfRight = wall.WallSides[2].Segments[wall.WallSides[2].Segments.Count - 1];
                            segmentOfRight.p2.CopyValuesFrom(wall.TopViewEdges[3]);
                        }
                    }

                    if (segmentL != null)
                    {
                        if (segmentL.Previous == segmentOfRight)
                        {
                            segmentL.Previous = null;
                        }

                        wall.WallSides[2].Segments[wall.WallSides[2].Segments.Count - 1].Next = null;
                    }

                    // The cap is chained only when GetEndSegment finds it, joining the right face
                    // into the cap and the cap into the left face.
                    WallSegment segmentOfSquareBegining = GetEndSegment(wall, 3, true);
                    if (segmentOfSquareBegining != null)
                    {						
                        AdjustWall(segmentOfSquareBegining, segmentOfLeft);
                        AdjustWall(segmentOfRight, segmentOfSquareBegining);
                    }
                    break;

                case IntersectionLocation.End:
                    // End case mirrors the beginning: it resets corners 1 and 2, rebuilds side 1,
                    // trims the last segment of side 0 and the first segment of side 2, and
                    // detaches their outside links.
                    wall.TopViewEdgesIntersected[1].CopyValuesFrom(wall.TopViewEdges[1]);
                    wall.TopViewEdgesIntersected[2].CopyValuesFrom(wall.TopViewEdges[2]);

                    wall.WallSides[1].Segments.Clear();
                    WallSegment segment2 = new WallSegment(wall.WallSides[1], wall.TopViewEdges[1], wall.TopViewEdges[2]);
                    wall.WallSides[1].Segments.Add(segment2);

                    WallSegment segmentOfRightEnd = wall.WallSides[0].Segments[wall.WallSides[0].Segments.Count - 1];
                    segmentOfRightEnd.p2.CopyValuesFrom(wall.TopViewEdges[1]);
                    segmentL = wall.WallSides[0].Segments[wall.WallSides[0].Segments.Count - 1].Next;

                    Vector2 v2 = segmentOfRightEnd.p2.SubtractNormalized(segmentOfRightEnd.p1);
                    if (wall.WallSides[0].Segments.Count > 1)
                    {
                        if (v2.NearEqual(segmentOfRightEnd.WallSide.Direction.Inverted()) || segmentOfRightEnd.Length.NearZero())
                        {
                            wall.WallSides[0].Segments.Remove(segmentOfRightEnd);
                            segmentOfRightEnd = wall.WallSides[0].Segments[wall.WallSides[0].Segments.Count - 1];
                            segmentOfRightEnd.p2.CopyValuesFrom(wall.TopViewEdges[1]);
                        }
                    }

                    if (segmentL != null)
                    {
                        if (segmentL.Previous == segmentOfRightEnd)
                        {
                            segmentL.Previous = null;
                        }
                        wall.WallSides[0].Segments[wall.WallSides[0].Segments.Count - 1].Next = null;
                    }

                    segmentR = wall.WallSides[2].Segments[0].Previous;
                    WallSegment segmentOfLeftEnd = wall.WallSides[2].Segments[0];
                    segmentOfLeftEnd.p1.CopyValuesFrom(wall.TopViewEdges[2]);
                    v2 = segmentOfLeftEnd.p2.SubtractNormalized(segmentOfLeftEnd.p1);

                    if (wall.WallSides[2].Segments.Count > 1)
                    {
                        if (v2.NearEqual(segmentOfLeftEnd.WallSide.Direction.Inverted()) || segmentOfLeftEnd.Length.NearZero())
                        {
                            wall.WallSides[2].Segments.Remove(segmentOfLeftEnd);
                            segmentOfLeftEnd = wall.WallSides[2].Segments[0];
                            segmentOfLeftEnd.p1.CopyValuesFrom(wall.TopViewEdges[2]);
                        }
                    }

                    if (segmentR != null)
                    {
                        if (segmentR.Next == segmentOfLeftEnd)
                        {
                            segmentR.Next = null;
                        }
                        wall.WallSides[2].Segments[0].Previous = null;
                    }

                    WallSegment segmentOfSquareEnd = GetEndSegment(wall, 1, true);

                    if (segmentOfSquareEnd != null)
                    {
                        AdjustWall(segmentOfSquareEnd, segmentOfLeftEnd);
                        AdjustWall(segmentOfRightEnd, segmentOfSquareEnd);
                    }
                    break;
            }
        }

        /// <summary>
        /// For an appendix, every side collapses to a single segment spanning the intersected
        /// corners, and the four segments are chained into a closed loop. Reusing an existing first
        /// segment keeps that object and its other properties. Non-appendix walls go to the
        /// single-argument overload.
        /// </summary>
        private static void AdjustWall(BaseWall wall, bool bAppendix)
        {
            if (bAppendix)
            {
                wall.InnerPoly.CopyValuesFrom(wall.TopViewEdgesIntersected);

                for (int i = 0; i < 4; i++)
                {
                    // j wraps around, so side 3 runs from corner 3 to corner 0.
                    int j = i + 1;
                    if (j >= 4) j = 0;

                    if (wall.WallSides[i].Segments.Count > 0)
                    {
                        WallSegment segment = wall.WallSides[i].Segments[0];

                        segment.p1.CopyValuesFrom(wall.TopViewEdgesIntersected[i]);
                        segment.p2.CopyValuesFrom(wall.TopViewEdgesIntersected[j]);
                        wall.WallSides[i].Segments.Clear();
                        wall.WallSides[i].Segments.Add(segment);
                    }
                    else
                    {
                        WallSegment segment = new WallSegment(wall.WallSides[i], wall.TopViewEdgesIntersected[i], wall.TopViewEdgesIntersected[j]);
                        wall.WallSides[i].Segments.Add(segment);
                    }
                }

                // The chaining starts only after all four sides are rebuilt, because each step
                // reads the first segment of the following side.
                for (int i = 0; i < 4; i++)
                {
                    int j = i + 1;
                    if (j >= 4) j = 0;

                    WallSegment segment1 = wall.WallSides[i].Segments[0];
                    WallSegment segment2 = wall.WallSides[j].Segments[0];
                    AdjustWall(segment1, segment2);
                }
            }
            else
            {
                AdjustWall(wall);
            }
        }

        /// <summary>
        /// Ends are squared through MakeSquareCorners, where None does nothing. A Between hit
        /// changes the wall only in block mode, by merging each face into one segment.
        /// </summary>
        private static void AdjustWall(BaseWall wall, IntersectionLocation location, bool bBlock)
        {
            if (location != IntersectionLocation.Between)
            {
                MakeSquareCorners(wall, location);
            }
            else
            {
                if (location == IntersectionLocation.Between && bBlock)
                {
                    for (int i = 0; i < 4; i += 2)
                    {
                        if (wall.WallSides[i].Segments.Count == 0)
                            continue;

                        // A single segment is not merged, but its Reference is cleared.
                        if (wall.WallSides[i].Segments.Count == 1)
                        {
                            wall.WallSides[i].Segments[0].Reference = null;
                            continue;
                        }

                        WallSegment segmentOfLeft = wall.WallSides[i].Segments[0];
                        WallSegment segmentOfRight = wall.WallSides[i].Segments[wall.WallSides[i].Segments.Count - 1];

                        // Both ids start at the left segment's id, so when the two ids match no
                        // material is removed.
                        int matID0 = segmentOfLeft.MatID;
                        int matID1 = segmentOfLeft.MatID;

                        if (segmentOfLeft != segmentOfRight)
                        {
                            // The merged segment keeps the lower material id. The higher one is
                            // removed from the wall when the two ids differ and the merge is made.
                            matID0 = Util.Max(segmentOfLeft.MatID, segmentOfRight.MatID);
                            matID1 = Util.Min(segmentOfLeft.MatID, segmentOfRight.MatID);
                        }

                        // The merged segment runs from the first segment's start to the last
                        // segment's end. Example: ids 3 and 5 give a segment with id 3, and
                        // material 5 is then removed.
                        WallSegment segment = new WallSegment(wall.WallSides[i], segmentOfLeft.p1, segmentOfRight.p2, matID1);

                        // A merge that collapses to zero length leaves the face as it was,
                        // material included.
                        if (!segment.Length.NearZero())
                        {
                            // Neighbours are read before Clear, because the old end segments are
                            // still their link holders at that point.
                            WallSegment next = segmentOfRight.Next;
                            WallSegment previous = segmentOfLeft.Previous;
                            AdjustWall(segment, next);
                            AdjustWall(previous, segment);
                            wall.WallSides[i].Segments.Clear();
                            wall.WallSides[i].Segments.Add(segment);
                            if (matID0 != matID1)
                            {
                                wall.RemoveMaterial(matID0);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns true only when wall1's hit flag differs from the flag of every other wall in
        /// walls. A wall's flag is set when it is parallel to wall0 and its intersected outline
        /// contains wall0's beginning corners 0 or 3, or when its center line meets wall0's nearer
        /// to wall0's start. A list of one wall counts as a hit.
        /// </summary>
        private static bool GetHitDirection(BaseWall wall0, BaseWall wall1, BaseObjectCollList walls)
        {
            if (walls.Count == 1)
            {
                return true;
            }

            bool bHit0 = false;
            bool bHit1 = false;
            Vector2 v0 = new Vector2(wall0.Direction);
            Vector2 v1 = new Vector2(wall1.Direction);

            if (v0.NearEqual(v1, Tolerance) || v0.NearEqual(v1.Inverted(), Tolerance))// retrieves coplanar blocks in same block mode ( slightly redundant but ok )
            {
                if (wall1.TopViewEdgesIntersected.IsPointInside(wall0.TopViewEdges[0], true, true) ||
                    wall1.TopViewEdgesIntersected.IsPointInside(wall0.TopViewEdges[3], true, true))
                {
                    bHit0 = true;
                }
            }

            // This test can set bHit0 even when the parallel test did not.
            Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(
                new Vector2(wall0.CenterLine.p1),
                new Vector2(wall0.CenterLine.p2),
                new Vector2(wall1.CenterLine.p1),
                new Vector2(wall1.CenterLine.p2));

            if (result.Hit)
            {
                Vector3 ip = new Vector3(result.IntersectionPoint);
                if (wall0.CenterLine.p1.GetDistanceTo(ip) < wall0.CenterLine.p2.GetDistanceTo(ip))
                {
                    bHit0 = true;
                }
            }

            foreach (BaseWall wallX in walls)
            {
                if (wallX != wall1)
                {
                    // The flag is recomputed for each other wall. Any wall that matches wall1's
                    // flag ends the search with false.
                    bHit1 = false;
                    Vector2 vX = new Vector2(wallX.Direction);
                    if (v0.NearEqual(vX, Tolerance) || v0.NearEqual(vX.Inverted(), Tolerance))
                    {
                        if (wallX.TopViewEdgesIntersected.IsPointInside(wall0.TopViewEdges[0], true, true) ||
                            wallX.TopViewEdgesIntersected.IsPointInside(wall0.TopViewEdges[3], true, true))
                        {
                            bHit1 = true;
                        }
                    }

                    result = Intersection2.IntersectionTwoLines(
                        new Vector2(wall0.CenterLine.p1),
                        new Vector2(wall0.CenterLine.p2),
                        new Vector2(wallX.CenterLine.p1),
                        new Vector2(wallX.CenterLine.p2));

                    if (result.Hit)
                    {
                        Vector3 ip = new Vector3(result.IntersectionPoint);
                        if (wall0.CenterLine.p1.GetDistanceTo(ip) < wall0.CenterLine.p2.GetDistanceTo(ip))
                        {
                            bHit1 = true;
                        }
                    }

                    if (bHit1 == bHit0)
                    {
                        return false;
                    }
                }
            }

            // Reached only when no other wall matched wall1's flag. If walls holds nothing but
            // wall1, bHit1 stays false and the result equals bHit0.
            return bHit0 != bHit1;
        }

        /// <summary>
        /// Rotates InnerPoly so that its first edge is the first edge found running in the
        /// direction of TopViewEdges corner 0 to 1. The point order and winding are kept. Example:
        /// points A,B,C,D with the matching edge C-D become C,D,A,B. If no edge matches, the
        /// polygon is unchanged.
        /// </summary>
        private static void DefinePolyBorder(BaseWall wall)
        {
            Vector2 dir = wall.TopViewEdges.Points[1].SubtractNormalized(wall.TopViewEdges.Points[0]);
            int index = -1;
            for (int i = 0; i < wall.InnerPoly.PointCount; i++)
            {
                // The last point pairs with the first, so the closing edge is also tested.
                Vector2 d = wall.InnerPoly.Points[i + 1 < wall.InnerPoly.PointCount ? i + 1 : 0].SubtractNormalized(wall.InnerPoly.Points[i]);
                if (dir.NearEqual(d))
                {
                    index = i;
                    break;
                }
            }
            if (index >= 0)
            {
                Poly2 poly = new Poly2();
                for (int i = 0; i < wall.InnerPoly.PointCount; i++)
                {
                    poly.Points.Add(wall.InnerPoly.Points[index]);
                    index++;
                    if (index >= wall.InnerPoly.PointCount) index = 0;
                }
                wall.InnerPoly.Points.Clear();
                wall.InnerPoly.CopyValuesFrom(poly);
            }
        }

        /// <summary>
        /// Returns the location of the first record in wall0's list whose guid is wall1's, or None
        /// when no record exists.
        /// </summary>
        private static IntersectionLocation GetWallIntersectionLocation(BaseWall wall0, BaseWall wall1)
        {
            foreach (IntersectionWall wall in wall0.intersectedWalls)
            {
                if (wall.WallGuid == wall1.ObjectGuid)
                {
                    return wall.Location;
                }
            }
            return IntersectionLocation.None;
        }

        /// <summary>
        /// Decides which end of wall0 wall1 meets, by comparing the distances from wall0's
        /// endpoints to a reference point. A tie counts as Beginning. Example: wall0 from (0,0) to
        /// (10,0) with a hit at (3,0) gives 3 against 7, so the result is Beginning.
        /// </summary>
        private static IntersectionLocation GetHitLocation(BaseWall wall0, BaseWall wall1)
        {
            // A DivideRoomWall uses the midpoint of wall1's center line instead of an intersection
            // point.
            if (wall0 is DivideRoomWall)
            {
                Vector3 pt = wall1.CenterLine.p1.MidPoint(wall1.CenterLine.p2);
                double d0 = wall0.CenterLine.p1.GetDistanceTo(pt);
                double d1 = wall0.CenterLine.p2.GetDistanceTo(pt);
                if (d0 <= d1)
                {
                    return IntersectionLocation.Beginning;
                }
                return IntersectionLocation.End;
            }
            Line2 l0 = new Line2(wall0.CenterLine);
            Line2 l1 = new Line2(wall1.CenterLine);

            Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(l0, l1);
            if (result.Hit)
            {
                double d0 = l0.p1.GetDistanceTo(result.IntersectionPoint);
                double d1 = l0.p2.GetDistanceTo(result.IntersectionPoint);
                if (d0 <= d1)
                {
                    return IntersectionLocation.Beginning;
                }
                return IntersectionLocation.End;
            }

            // If the center lines give no hit, wall1's beginning cap edge, corner 3 to corner 0,
            // is tried before giving up with None.
            l1 = new Line2(wall1.TopViewEdges[3], wall1.TopViewEdges[0]);

            result = Intersection2.IntersectionTwoLines(l0, l1);
            if (result.Hit)
            {
                double d0 = l0.p1.GetDistanceTo(result.IntersectionPoint);
                double d1 = l0.p2.GetDistanceTo(result.IntersectionPoint);
                if (d0 <= d1)
                {
                    return IntersectionLocation.Beginning;
                }
                return IntersectionLocation.End;
            }

            return IntersectionLocation.None;
        }
    }
}
