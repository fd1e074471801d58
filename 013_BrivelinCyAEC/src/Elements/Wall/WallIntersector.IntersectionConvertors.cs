/*
 * Reworks the segment lists on the four sides of two walls where they meet, for a cross joint, a
 * corner and a collision, and rebuilds each wall's outline and inner polygon from the result. Side
 * i of a wall runs from corner i to corner (i + 1) % 4 of its top-view outline, and sides 1 and 3
 * are the end faces. The converters detect a case, move segment endpoints onto computed
 * intersection points, link segments across the two walls with ConnectSegment, and then call
 * ConnectInnerSegments on the second wall. All of them change the walls' segment lists in place,
 * and cleared end faces stay cleared even on a false return. ConvexCornnerIntersectionConvertor
 * depends on GetCornnerInterseciton, which in turn runs IsIntersectionEdgeIntersection;
 * UpdateInnerEdge rebuilds the edges from the segments before it copies the corners into
 * InnerPoly.
 */
using System;
using System.Collections.Generic;

using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// A class to implement an algorithm that updates the intersections of two walls
    /// </summary>
    public sealed partial class WallIntersector
    {
        // updates the intersection of two walls if one wall is the actual cross wall of another wall.
        static bool AcrossIntersectionConvertor(BaseWall w1, BaseWall w2, BaseObjectCollList objList)
        {
            // Two slots per wall. wSeg1 and wSeg2 come from the wall that meets with an end face,
            // and wSeg3 and wSeg4 from the other wall. The pairs tried are wSeg1 with wSeg3, then
            // wSeg4 with wSeg2.
            WallSegment wSeg1 = null;
            WallSegment wSeg2 = null;
            WallSegment wSeg3 = null;
            WallSegment wSeg4 = null;

            // Starting at -1 means that a side value matching no case leaves its two segment slots
            // null, so the null checks below skip that pair.
            int side1 = -1;
            int side2 = -1;

            // When SpecialWallIntersections reports a joint, side1 and side2 tell which side of
            // each wall is involved and so which long-side segments have to be stretched.
            if (SpecialWallIntersections(w1, w2, out side1, out side2))
            {
                // The third argument of GetWallSegment is read here as it is used in ConnectWall:
                // false is the segment at the end of a side and true the one at its start. Side 1
                // lies between the end of side 0 (corner 1) and the start of side 2 (corner 2).
                // Side 3 lies between the start of side 0 (corner 0) and the end of side 2 (corner
                // 3). The end face is emptied because the long sides will now meet the other wall
                // directly.
                switch (side1)
                {
                    case 1:
                        wSeg1 = GetWallSegment(w1, 0, false);
                        wSeg2 = GetWallSegment(w1, 2, true);
                        w1.WallSides[1].Segments.Clear();
                        break;

                    case 3:
                        wSeg1 = GetWallSegment(w1, 0, true);
                        wSeg2 = GetWallSegment(w1, 2, false);
                        w1.WallSides[3].Segments.Clear();
                        break;
                }

                // Cases 0 and 3 choose the same segments and clear side 3. Cases 1 and 2 choose
                // the same segments and clear side 1. A corner index and the end face next to it
                // therefore lead to the same handling.
                switch (side2)
                {
                    case 0:
                        wSeg3 = GetWallSegment(w2, 0, true);
                        wSeg4 = GetWallSegment(w2, 2, false);
                        w2.WallSides[3].Segments.Clear();
                        break;

                    case 1:
                        wSeg3 = GetWallSegment(w2, 2, true);
                        wSeg4 = GetWallSegment(w2, 0, false);
                        w2.WallSides[1].Segments.Clear();
                        break;

                    case 2:
                        wSeg3 = GetWallSegment(w2, 2, true);
                        wSeg4 = GetWallSegment(w2, 0, false);
                        w2.WallSides[1].Segments.Clear();
                        break;

                    case 3:
                        wSeg3 = GetWallSegment(w2, 0, true);
                        wSeg4 = GetWallSegment(w2, 2, false);
                        w2.WallSides[3].Segments.Clear();
                        break;
                }

                // Example: if wSeg1 runs from (0,0) to (5,0), wSeg3 from (6,-1) to (6,3), and the
                // call reports a hit at (6,0), then wSeg1.p2 and wSeg3.p1 both become (6,0) and
                // the two segments are linked end to start. Only Hit is checked here, not the
                // intersection type.
                if (wSeg1 != null)
                {
                    if (wSeg3 != null)
                    {
                        Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wSeg1.p1, wSeg1.p2, wSeg3.p1, wSeg3.p2);

                        if (result.Hit)
                        {
                            wSeg1.p2.CopyValuesFrom(result.IntersectionPoint);
                            wSeg3.p1.CopyValuesFrom(result.IntersectionPoint);

                            ConnectSegment(wSeg1, wSeg3);
                            // ConnectInnerSegments always receives w2, whichever wall supplied
                            // which segment. The method returns after the first pair that meets,
                            // so the second pair is tried only when this one is null or misses.
                            ConnectInnerSegments(w2, objList);
                            return true;
                        }
                    }
                }

                // This is the second long side of the joint, linked in the opposite direction:
                // wSeg4 ends at the hit point and wSeg2 starts there.
                if (wSeg2 != null && wSeg4 != null)
                {
                    Intersection2.LineIntersectionResult result2 = Intersection2.IntersectionTwoLines(wSeg4.p1, wSeg4.p2, wSeg2.p1, wSeg2.p2);

                    if (result2.Hit)
                    {
                        wSeg4.p2.CopyValuesFrom(result2.IntersectionPoint);
                        wSeg2.p1.CopyValuesFrom(result2.IntersectionPoint);

                        ConnectSegment(wSeg4, wSeg2);
                        ConnectInnerSegments(w2, objList);
                        return true;
                    }
                }
            }

            // Same joint with the roles swapped. The out values are overwritten, and the segment
            // variables are cleared so a case that does not match leaves them null.
            wSeg1 = null;
            wSeg2 = null;
            wSeg3 = null;
            wSeg4 = null;

            // w2 now plays the end-face role, so end faces of w2 are cleared in the first switch
            // and those of w1 in the second.
            if (SpecialWallIntersections(w2, w1, out side1, out side2))
            {
                switch (side1)
                {
                    case 1:
                        wSeg1 = GetWallSegment(w2, 0, false);
                        wSeg2 = GetWallSegment(w2, 2, true);
                        w2.WallSides[1].Segments.Clear();
                        break;

                    case 3:
                        wSeg1 = GetWallSegment(w2, 0, true);
                        wSeg2 = GetWallSegment(w2, 2, false);
                        w2.WallSides[3].Segments.Clear();
                        break;
                }

                switch (side2)
                {
                    case 0:
                        wSeg3 = GetWallSegment(w1, 0, true);
                        wSeg4 = GetWallSegment(w1, 2, false);
                        w1.WallSides[3].Segments.Clear();
                        break;

                    case 1:
                        wSeg3 = GetWallSegment(w1, 2, true);
                        wSeg4 = GetWallSegment(w1, 0, false);
                        w1.WallSides[1].Segments.Clear();
                        break;

                    case 2:
                        wSeg3 = GetWallSegment(w1, 2, true);
                        wSeg4 = GetWallSegment(w1, 0, false);
                        w1.WallSides[1].Segments.Clear();
                        break;

                    case 3:
                        wSeg3 = GetWallSegment(w1, 0, true);
                        wSeg4 = GetWallSegment(w1, 2, false);
                        w1.WallSides[3].Segments.Clear();
                        break;
                }

                if (wSeg1 != null)
                {
                    if (wSeg3 != null)
                    {
                        Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wSeg1.p1, wSeg1.p2, wSeg3.p1, wSeg3.p2);

                        if (result.Hit)
                        {
                            wSeg1.p2.CopyValuesFrom(result.IntersectionPoint);
                            wSeg3.p1.CopyValuesFrom(result.IntersectionPoint);

                            ConnectSegment(wSeg1, wSeg3);
                            // As in the first pass, w2 is passed to ConnectInnerSegments.
                            ConnectInnerSegments(w2, objList);
                            return true;
                        }
                    }
                }

                // wSeg2 and wSeg4 are assigned in the same switch cases as wSeg1 and wSeg3, so
                // they are non-null whenever wSeg1 and wSeg3 are assigned.
                if (wSeg1 != null)
                {
                    if (wSeg3 != null)
                    {
                        Intersection2.LineIntersectionResult result2 = Intersection2.IntersectionTwoLines(wSeg4.p1, wSeg4.p2, wSeg2.p1, wSeg2.p2);

                        if (result2.Hit)
                        {
                            wSeg4.p2.CopyValuesFrom(result2.IntersectionPoint);
                            wSeg2.p1.CopyValuesFrom(result2.IntersectionPoint);

                            ConnectSegment(wSeg4, wSeg2);
                            ConnectInnerSegments(w2, objList);
                            return true;
                        }
                    }
                }
            }

            // Reached when neither order gives a hit. Any end face cleared along the way stays
            // cleared.
            return false;
        }

        /// <summary>
        /// Tests each of the four outline edges of w1 against each of the four of w2, 16 pairs in
        /// all, and returns true on the first hit of type Real. With includeCornerEdges false, a
        /// pair of edges that shares any corner point within NearEqual is skipped, so two walls
        /// that only touch at a shared corner give false.
        /// </summary>
        private static bool IsIntersectionEdgeIntersection(BaseWall w1, BaseWall w2, bool includeCornerEdges)
        {
            for (int i = 0; i < 4; i++)
            {
                // k wraps to 0 when i is 3, so edge 3 closes the quadrilateral from corner 3 back
                // to corner 0. m does the same for w2.
                int k = i + 1;
                if (k == 4)
                    k = 0;

                for (int j = 0; j < 4; j++)
                {
                    int m = j + 1;
                    if (m == 4)
                        m = 0;

                    // skip edges that share a corner point
                    if (!includeCornerEdges)
                    {
                        if (w1.TopViewEdgesIntersected[i].NearEqual(w2.TopViewEdgesIntersected[j]))
                            continue;

                        if (w1.TopViewEdgesIntersected[k].NearEqual(w2.TopViewEdgesIntersected[j]))
                            continue;

                        if (w1.TopViewEdgesIntersected[i].NearEqual(w2.TopViewEdgesIntersected[m]))
                            continue;

                        if (w1.TopViewEdgesIntersected[k].NearEqual(w2.TopViewEdgesIntersected[m]))
                            continue;
                    }

                    Intersection2.LineIntersectionResult result;

                    result = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[i],
                        w1.TopViewEdgesIntersected[k],
                        w2.TopViewEdgesIntersected[j],
                        w2.TopViewEdgesIntersected[m]);

                    // A hit that is not of type Real does not count as a crossing here.
                    if (result.Hit && result.Type == Intersection2.LineIntersectionType.Real)
                        return true;
                }
            }

            return false;
        }

        // Gets the cornner point intersection between two walls.
        static bool GetCornnerInterseciton(BaseWall w1, BaseWall w2, out int side1, out int side2, bool complementIntersection)
        {
            // Compares every corner of w1 with every corner of w2. side1 and side2 keep the
            // indices of the last matching pair, and count holds how many pairs matched.
            bool result = false;

            side1 = -1;
            side2 = -1;

            int count = 0;

            for (int i = 0; i < 4; i++)
            {
                for (int j = 0; j < 4; j++)
                {
                    if (w1.TopViewEdgesIntersected[i].NearEqual(w2.TopViewEdgesIntersected[j]))
                    {
                        side1 = i;
                        side2 = j;
                        count++;
                    }
                }
            }

            // Only exactly one shared corner qualifies. The result is then whether the
            // edge-crossing test, run without the corner-sharing edges, equals
            // complementIntersection. With false, the result is true only when the walls share one
            // corner and no other edges cross. Example: w1 corner 2 equal to w2 corner 0 gives
            // side1 = 2 and side2 = 0. With no matches, or with two or more, the result is false,
            // although in the second case side1 and side2 still hold the last match.
            if (count == 1)
                result = IsIntersectionEdgeIntersection(w1, w2, false) == complementIntersection;

            return result;
        }

        // Gets the inside wal segments intersected by two cornner walls
        private static void GetInsideWallSegments(BaseWall w1, BaseWall w2, int side1, int side2,
            out WallSegment w1Seg, out WallSegment w2Seg, out bool w1SegINeeded, out bool w2SegINeeded)
        {
            // Corner values outside 0..3 leave both segments null and both flags false.
            w1Seg = null;
            w2Seg = null;

            w1SegINeeded = false;
            w2SegINeeded = false;

            // For a shared corner, this picks the segment of the long side that does not touch it,
            // at the same end of the wall. Corner 0 takes the end of side 2 (at corner 3), corner
            // 1 the start of side 2 (at corner 2), corner 2 the end of side 0 (at corner 1) and
            // corner 3 the start of side 0 (at corner 0). The flag is true when that segment's p1
            // is the end to move and false when it is p2.
            switch (side1)
            {
                case 0:
                    w1SegINeeded = false;
                    w1Seg = GetWallSegment(w1, 2, false);
                    break;

                case 1:
                    w1SegINeeded = true;
                    w1Seg = GetWallSegment(w1, 2, true);
                    break;

                case 2:
                    w1SegINeeded = false;
                    w1Seg = GetWallSegment(w1, 0, false);
                    break;

                case 3:
                    w1SegINeeded = true;
                    w1Seg = GetWallSegment(w1, 0, true);
                    break;

            }

            switch (side2)
            {
                case 0:
                    w2SegINeeded = false;
                    w2Seg = GetWallSegment(w2, 2, false);
                    break;

                case 1:
                    w2SegINeeded = true;
                    w2Seg = GetWallSegment(w2, 2, true);
                    break;


                case 2:
                    w2SegINeeded = false;
                    w2Seg = GetWallSegment(w2, 0, false);
                    break;

                case 3:
                    w2SegINeeded = true;
                    w2Seg = GetWallSegment(w2, 0, true);
                    break;

            }
        }

        // Updates the intersection of two walls when they form a convex corner.
        static bool ConvexCornnerIntersectionConvertor(BaseWall w1, BaseWall w2, BaseObjectCollList objList)
        {
            int side1, side2;

            // Goes on only when the walls share exactly one corner and no other edges cross.
            if (GetCornnerInterseciton(w1, w2, out side1, out side2, false))
            {
                // When both corner indices are even, or both odd, the segments already meet at the
                // shared corner. They are only chained across the two walls, with no points moved.
                // Segments[0] and Segments[Count - 1] throw on an empty side list, so each side
                // used here must hold at least one segment.
                if (side1 == 0)
                {
                    if (side2 == 0)
                    {
                        // Both walls start at the shared corner 0. w1's side 3 is chained into
                        // w2's side 0, and w2's side 3 into w1's side 0, which joins the two
                        // outlines into one loop around the corner.
                        ConnectSegment(w1.WallSides[3].Segments[0], w2.WallSides[0].Segments[0]);
                        ConnectSegment(w2.WallSides[3].Segments[w2.WallSides[3].Segments.Count - 1], w1.WallSides[0].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }

                    if (side2 == 2)
                    {
                        ConnectSegment(w1.WallSides[3].Segments[0], w2.WallSides[2].Segments[0]);
                        ConnectSegment(w2.WallSides[1].Segments[w2.WallSides[1].Segments.Count - 1], w1.WallSides[0].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }
                }

                if (side1 == 2)
                {
                    if (side2 == 0)
                    {
                        ConnectSegment(w1.WallSides[1].Segments[0], w2.WallSides[0].Segments[0]);
                        ConnectSegment(w2.WallSides[3].Segments[w2.WallSides[3].Segments.Count - 1], w1.WallSides[2].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }

                    if (side2 == 2)
                    {
                        ConnectSegment(w1.WallSides[1].Segments[0], w2.WallSides[2].Segments[0]);
                        ConnectSegment(w2.WallSides[1].Segments[w2.WallSides[1].Segments.Count - 1], w1.WallSides[2].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }
                }

                if (side1 == 1)
                {
                    if (side2 == 1)
                    {
                        ConnectSegment(w1.WallSides[0].Segments[w1.WallSides[0].Segments.Count - 1], w2.WallSides[1].Segments[0]);
                        ConnectSegment(w2.WallSides[0].Segments[w2.WallSides[0].Segments.Count - 1], w1.WallSides[1].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }

                    if (side2 == 3)
                    {
                        ConnectSegment(w1.WallSides[0].Segments[w1.WallSides[0].Segments.Count - 1], w2.WallSides[3].Segments[0]);
                        ConnectSegment(w2.WallSides[2].Segments[w2.WallSides[2].Segments.Count - 1], w1.WallSides[1].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }
                }

                if (side1 == 3)
                {
                    if (side2 == 1)
                    {
                        ConnectSegment(w1.WallSides[2].Segments[w1.WallSides[2].Segments.Count - 1], w2.WallSides[1].Segments[0]);
                        ConnectSegment(w2.WallSides[0].Segments[w2.WallSides[0].Segments.Count - 1], w1.WallSides[3].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }

                    if (side2 == 3)
                    {
                        ConnectSegment(w1.WallSides[2].Segments[w1.WallSides[2].Segments.Count - 1], w2.WallSides[3].Segments[0]);
                        ConnectSegment(w2.WallSides[2].Segments[w2.WallSides[2].Segments.Count - 1], w1.WallSides[3].Segments[0]);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }
                }
                else
                {
                    WallSegment w1Seg;
                    WallSegment w2Seg;

                    bool w1SegINeeded;
                    bool w2SegINeeded;

                    GetInsideWallSegments(w1, w2, side1, side2, out w1Seg, out w2Seg, out w1SegINeeded, out w2SegINeeded);

                    // Intersects the two opposite long-side segments chosen for the shared corner.
                    // Only a hit of type Virtual is taken here, the opposite of the Real test used
                    // for edge crossings.
                    Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(w1Seg.p1, w1Seg.p2, w2Seg.p1, w2Seg.p2);

                    if (result.Hit && result.Type == Intersection2.LineIntersectionType.Virtual)
                    {
                        // Corners 0 and 3 border end face 3, and corners 1 and 2 border end face
                        // 1. The face at the shared corner's end is removed because the long sides
                        // now meet at the new point.
                        if (side1 == 0 || side1 == 3)
                        {
                            w1.WallSides[3].Segments.Clear();
                        }
                        else
                        {
                            w1.WallSides[1].Segments.Clear();
                        }

                        // The flag from GetInsideWallSegments decides which end of the segment
                        // moves and so the direction of the link. A moved p1 gets linked as the
                        // successor of the other wall's segment, and a moved p2 as its
                        // predecessor.
                        if (w1SegINeeded)
                        {
                            w1Seg.p1.CopyValuesFrom(result.IntersectionPoint);
                            ConnectSegment(w2Seg, w1Seg);
                        }
                        else
                        {
                            w1Seg.p2.CopyValuesFrom(result.IntersectionPoint);
                            ConnectSegment(w1Seg, w2Seg);
                        }

                        if (side2 == 0 || side2 == 3)
                        {
                            w2.WallSides[3].Segments.Clear();
                        }
                        else
                        {
                            w2.WallSides[1].Segments.Clear();
                        }

                        if (w2SegINeeded)
                        {
                            w2Seg.p1.CopyValuesFrom(result.IntersectionPoint);
                            ConnectSegment(w1Seg, w2Seg);
                        }
                        else
                        {
                            w2Seg.p2.CopyValuesFrom(result.IntersectionPoint);
                            ConnectSegment(w2Seg, w1Seg);
                        }

                        // Only this branch moves points, so only here do both outlines have to be
                        // rebuilt from the segments before ConnectInnerSegments runs.
                        w1.BuildEdgesFromSegments(false);
                        w2.BuildEdgesFromSegments(false);

                        ConnectInnerSegments(w2, objList);
                        return true;
                    }
                }
            }

            return false;
        }

        // Update an inner edges.
        private static void UpdateInnerEdge(BaseWall w, bool includeLayout, BaseObjectCollList objList)
        {
            // The outline is rebuilt from the current segments first, because InnerPoly is seeded
            // from TopViewEdgesIntersected straight after.
            w.BuildEdgesFromSegments(includeLayout);

            w.InnerPoly.Points.Clear();
            w.InnerPoly.CopyValuesFrom(w.TopViewEdgesIntersected);

            if (w.WallSides[1].Segments.Count > 0)
            {
                // If the end face 1 segment does not reach the corners, its ends are inserted
                // after corner 1. p2 goes in first, then p1 is inserted in front of it at index 2,
                // so the order becomes corner1, p1, p2, corner2.
                WallSegment wSeg1 = GetWallSegment(w, 1, true);
                if (!wSeg1.p2.NearEqual(w.TopViewEdgesIntersected[2]))
                {
                    w.InnerPoly.Points.Insert(2, new Vector2(wSeg1.p2));
                }

                if (!wSeg1.p1.NearEqual(w.TopViewEdgesIntersected[1]))
                {
                    w.InnerPoly.Points.Insert(2, new Vector2(wSeg1.p1));
                }
            }

            // The points of side 3 are appended after corner 3, so the polygon closes from them
            // back to corner 0. Example: [c0, c1, c2, c3] becomes [c0, c1, c2, c3, p1, p2] when
            // neither end of the segment lies on its corner.
            if (w.WallSides[3].Segments.Count > 0)
            {
                WallSegment wSeg3 = GetWallSegment(w, 3, true);

                if (!wSeg3.p1.NearEqual(w.TopViewEdgesIntersected[3]))
                    w.InnerPoly.Points.Add(new Vector2(wSeg3.p1));

                if (!wSeg3.p2.NearEqual(w.TopViewEdgesIntersected[0]))
                    w.InnerPoly.Points.Add(new Vector2(wSeg3.p2));
            }

            // The same rebuild runs for each wall listed in intersectedWalls. A Guid that does not
            // resolve to a BaseWall in the document is skipped.
            foreach (IntersectionWall iWall in w.intersectedWalls)
            {
                BaseWall subWall = w.Document.FindBaseObjectByGuid(iWall.WallGuid) as BaseWall;

                if (subWall != null)
                {
                    subWall.BuildEdgesFromSegments(includeLayout);

                    subWall.InnerPoly.Points.Clear();
                    subWall.InnerPoly.CopyValuesFrom(subWall.TopViewEdgesIntersected);

                    if (subWall.WallSides[1].Segments.Count > 0)
                    {
                        WallSegment wSeg1 = GetWallSegment(subWall, 1, true);
                        if (!wSeg1.p2.NearEqual(subWall.TopViewEdgesIntersected[2]))
                        {
                            subWall.InnerPoly.Points.Insert(2, new Vector2(wSeg1.p2));
                        }

                        if (!wSeg1.p1.NearEqual(subWall.TopViewEdgesIntersected[1]))
                        {
                            subWall.InnerPoly.Points.Insert(2, new Vector2(wSeg1.p1));
                        }
                    }

                    if (subWall.WallSides[3].Segments.Count > 0)
                    {
                        WallSegment wSeg3 = GetWallSegment(subWall, 3, true);

                        if (!wSeg3.p1.NearEqual(subWall.TopViewEdgesIntersected[3]))
                            subWall.InnerPoly.Points.Add(new Vector2(wSeg3.p1));

                        if (!wSeg3.p2.NearEqual(subWall.TopViewEdgesIntersected[0]))
                            subWall.InnerPoly.Points.Add(new Vector2(wSeg3.p2));
                    }
                }
            }
        }

        // A method that Checks whether line segments of two walls intersect.
        // A faster but less-accurate intersection test.
        static bool PseudoCollisionCheck(BaseWall w1, BaseWall w2)
        {
            // Checks the four raw corners of w1 (TopViewEdges, not the intersected ones) against
            // w2's intersected outline and reports true if any of them lies inside. Two walls
            // crossing in a plus shape, where no corner of w1 lies inside w2, give false.
            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdges[0]) ||
                    w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdges[1]) ||
                    w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdges[2]) ||
                    w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdges[3]))
            {
                return true;
            }

            return false;
        }

        // The method that updates the wall segments when two walls intersect.
        private static void UpdateSegments(BaseWall w1, BaseWall w2,
            IntersectionLocation loc)
        {
            // Collects copies of every segment from all four sides of w2. Only their endpoints are
            // read below, to find where w1's segments touch w2.
            WallSegmentList secondWallSeg = new WallSegmentList();
            WallSegmentList localSeg;

            for (int i = 0; i < 4; i++)
            {
                secondWallSeg.AddRange(w2.WallSides[i].Segments.Copy());
            }

            localSeg = new WallSegmentList();

            for (int i = 0; i < 4; i++)
            {
                // localSeg starts as the side's current segments and gets merged segments
                // appended. It is then filtered and written back as the side's new list.
                localSeg.Clear();

                foreach (WallSegment seg in w1.WallSides[i].Segments)
                    localSeg.Add(seg);

                if (localSeg.Count > 0) // there are some segments to update
                {
                    bool needEdgeUpdate = false;

                    // At most one change is made per side. The inner break leaves the scan over
                    // w2's segments, and needEdgeUpdate then stops the outer loop on its next
                    // pass.
                    for (int j = 0; j < w1.WallSides[i].Segments.Count; j++)
                    {
                        if (needEdgeUpdate)
                            break;

                        WallSegment lSeg = w1.WallSides[i].Segments[j];

                        foreach (WallSegment segSeg in secondWallSeg)
                        {
                            // The end of lSeg touches w2. If lSeg is the side's last segment, its
                            // end is pulled out to the next corner. Otherwise a merged copy from
                            // lSeg.p1 to the next segment's p2 is added. Example: A (0,0)-(2,0)
                            // and B (3,0)-(5,0) touching w2 at (2,0) give a new segment from (0,0)
                            // to (5,0), linked from A's predecessor to B's successor.
                            if (lSeg.p2.NearEqual(segSeg.p1) || lSeg.p2.NearEqual(segSeg.p2))
                            {
                                if (j == w1.WallSides[i].Segments.Count - 1) // last segment
                                {
                                    int nextI = i + 1;

                                    if (nextI >= 4)
                                        nextI = 0;

                                    lSeg.p2.CopyValuesFrom(w1.TopViewEdges[nextI]);
                                    needEdgeUpdate = true;

                                    break;
                                }
                                else
                                {
                                    WallSegment iSeg = w1.WallSides[i].Segments[j + 1];
                                    WallSegment segExtr = new WallSegment(lSeg);

                                    segExtr.p2.CopyValuesFrom(iSeg.p2);
                                    localSeg.Add(segExtr);

                                    // A and B stay in localSeg next to the merged copy and are
                                    // only marked Divided. Of the segments in localSeg, only
                                    // near-zero-length ones are dropped below.
                                    lSeg.Divided = true; iSeg.Divided = true;

                                    ConnectSegment(lSeg.Previous, segExtr);
                                    ConnectSegment(segExtr, iSeg.Next);

                                    needEdgeUpdate = true;

                                    break;
                                }
                            }

                            else if (lSeg.p1.NearEqual(segSeg.p1) || lSeg.p1.NearEqual(segSeg.p2))
                            {
                                if (j == 0) // first segment
                                {
                                    lSeg.p1.CopyValuesFrom(w1.TopViewEdges[i]);
                                    needEdgeUpdate = true;

                                    break;
                                }
                                else
                                {
                                    WallSegment iSeg = w1.WallSides[i].Segments[j - 1];
                                    WallSegment segExtr = new WallSegment(lSeg);


                                    segExtr.p1.CopyValuesFrom(iSeg.p1);
                                    localSeg.Add(segExtr);

                                    lSeg.Divided = true; iSeg.Divided = true;

                                    ConnectSegment(iSeg.Previous, segExtr);
                                    ConnectSegment(segExtr, lSeg.Next);

                                    needEdgeUpdate = true;

                                    break;
                                }
                            }
                        }
                    }

                    // All segments in the new list are relinked before the side list is replaced.
                    // The ones whose length is near zero are then left out of it.
                    ConnectSegments(localSeg);

                    w1.WallSides[i].Segments.Clear();

                    foreach (WallSegment seg in localSeg)
                    {
                        if (!CyMath.Util.NearZero(seg.Length))
                            w1.WallSides[i].Segments.Add(seg);
                    }
                }
            }

            // The outline is rebuilt once, after all four sides have been processed.
            w1.BuildEdgesFromSegments(false);
        }

        // resets the wall segments to the wall edges and connects them at the corners
        static void ConnectWall(BaseWall w)
        {
            // After the reset, both the intersected outline and InnerPoly are set back to the
            // wall's own corners, which undoes any earlier trimming against other walls.
            w.Reset(false, true);

            w.TopViewEdgesIntersected.CopyValuesFrom(w.TopViewEdges);
            w.InnerPoly.CopyValuesFrom(w.TopViewEdges);

            WallSegment wSeg1 = null;
            WallSegment wSeg2 = null;

            for (int i = 0; i < 4; i++)
            {
                int j = i + 1;
                if (j >= 4)
                    j = 0;

                // Each side is reduced to one segment from corner i to corner (i + 1) % 4. An
                // empty side gets a new segment. Otherwise the first existing segment is reused
                // with its ends moved to the corners, and the rest are dropped.
                if (w.WallSides[i].Segments.Count == 0) // create only one segment
                {
                    WallSegment wSeg = new WallSegment(w.WallSides[i], w.TopViewEdges[i], w.TopViewEdges[j]);
                    w.WallSides[i].Segments.Add(wSeg);
                }
                else // respect existing segments.
                {
                    wSeg1 = GetWallSegment(w, i, true);
                    wSeg2 = GetWallSegment(w, i, false);

                    wSeg1.p1.CopyValuesFrom(w.TopViewEdges[i]);
                    wSeg1.p2.CopyValuesFrom(w.TopViewEdges[j]);

                    w.WallSides[i].Segments.Clear();
                    w.WallSides[i].Segments.Add(wSeg1);
                }

                // connect the side segments at the corners of the wall
                wSeg1 = GetWallSegment(w, 0, false);
                wSeg2 = GetWallSegment(w, 1, true);
                ConnectSegment(wSeg1, wSeg2);

                wSeg1 = GetWallSegment(w, 1, false);
                wSeg2 = GetWallSegment(w, 2, true);
                ConnectSegment(wSeg1, wSeg2);

                wSeg1 = GetWallSegment(w, 2, false);
                wSeg2 = GetWallSegment(w, 3, true);
                ConnectSegment(wSeg1, wSeg2);

                wSeg1 = GetWallSegment(w, 3, false);
                wSeg2 = GetWallSegment(w, 0, true);
                ConnectSegment(wSeg1, wSeg2);
            }
        }

        // adjusts the segment of the second wall based on the intersection location.
        static void UpdateWallSegment(BaseWall w1, BaseWall w2, IntersectionLocation loc)
        {
            // A joint in the middle of w2 leaves w1's segments unchanged.
            if (loc == IntersectionLocation.Between)
            {
                return;
            }
            // At the Beginning, w2's side-0 start and side-2 end are used. Both lie at the
            // corner-0 and corner-3 end of w2. Only w1's long sides 0 and 2 are examined, and at
            // most one merge happens before returning.
            if (loc == IntersectionLocation.Beginning)
            {
                WallSegment wSeg1 = GetWallSegment(w2, 0, true);
                WallSegment wSeg2 = GetWallSegment(w2, 2, false);

                // deals with z shapes
                for (int i = 0; i < 4; i += 2)
                {
                    // If a w1 segment ends where wSeg1 starts and is not the last, the next
                    // segment is absorbed into it. If a w1 segment starts where wSeg2 ends and is
                    // not the first, the previous one is absorbed instead. In both cases the links
                    // are kept across the removed segment.
                    for (int j = 0; j < w1.WallSides[i].Segments.Count; j++)
                    {
                        WallSegment wSeg = w1.WallSides[i].Segments[j];
                        if (wSeg.p2.NearEqual(wSeg1.p1))
                        {
                            if (j < w1.WallSides[i].Segments.Count - 1)
                            {
                                WallSegment wNext = w1.WallSides[i].Segments[j + 1];
                                WallSegment wNext2 = wNext.Next;

                                wSeg.p2.CopyValuesFrom(wNext.p2);

                                ConnectSegment(wSeg, wNext2);
                                w1.WallSides[i].Segments.Remove(wNext);

                                return;
                            }
                        }

                        if (wSeg.p1.NearEqual(wSeg2.p2))
                        {
                            if (j > 0)
                            {
                                WallSegment wPrev = w1.WallSides[i].Segments[j - 1];
                                WallSegment wPrev2 = wPrev.Previous;

                                wSeg.p1.CopyValuesFrom(wPrev.p1);

                                ConnectSegment(wPrev2, wSeg);
                                w1.WallSides[i].Segments.Remove(wPrev);

                                return;
                            }
                        }
                    }
                }

                // Checks the gap between each pair of consecutive segments. If wSeg1 or wSeg2
                // crosses that gap with a Real hit, the gap is closed. Example: segments
                // (0,0)-(2,0) and (4,0)-(6,0) leave a gap from (2,0) to (4,0). A Real hit there
                // makes the first segment (0,0)-(6,0) and removes the second.
                for (int i = 0; i < 4; i += 2)
                {
                    if (w1.WallSides[i].Segments.Count > 1)
                    {
                        for (int j = 0; j < w1.WallSides[i].Segments.Count - 1; j++)
                        {
                            WallSegment prevWallSeg = w1.WallSides[i].Segments[j];
                            WallSegment currWallSeg = w1.WallSides[i].Segments[j + 1];
                            Line2 newLine = new Line2(prevWallSeg.p2, currWallSeg.p1);

                            Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wSeg1, newLine);

                            if (result.Hit && result.Type == Intersection2.LineIntersectionType.Real)
                            {
                                WallSegment nextWallSeg = currWallSeg.Next;

                                prevWallSeg.p2.CopyValuesFrom(currWallSeg.p2);

                                ConnectSegment(prevWallSeg, nextWallSeg);
                                w1.WallSides[i].Segments.Remove(currWallSeg);

                                return;
                            }

                            result = Intersection2.IntersectionTwoLines(wSeg2, newLine);

                            if (result.Hit && result.Type == Intersection2.LineIntersectionType.Real)
                            {
                                WallSegment nextWallSeg = currWallSeg.Next;

                                prevWallSeg.p2.CopyValuesFrom(currWallSeg.p2);

                                ConnectSegment(prevWallSeg, nextWallSeg);
                                w1.WallSides[i].Segments.Remove(currWallSeg);

                                return;
                            }
                        }
                    }
                }
            }

            // At the End, w2's side-2 start and side-0 end are used. Both lie at the corner-1 and
            // corner-2 end of w2. The same two passes as at the Beginning then run on w1's sides 0
            // and 2.
            if (loc == IntersectionLocation.End)
            {
                WallSegment wSeg1 = GetWallSegment(w2, 2, true);
                WallSegment wSeg2 = GetWallSegment(w2, 0, false);

                // deals with z shapes
                for (int i = 0; i < 4; i += 2)
                {
                    for (int j = 0; j < w1.WallSides[i].Segments.Count; j++)
                    {
                        WallSegment wSeg = w1.WallSides[i].Segments[j];
                        if (wSeg.p2.NearEqual(wSeg1.p1))
                        {
                            if (j < w1.WallSides[i].Segments.Count - 1)
                            {
                                WallSegment wNext = w1.WallSides[i].Segments[j + 1];
                                WallSegment wNext2 = wNext.Next;

                                wSeg.p2.CopyValuesFrom(wNext.p2);

                                ConnectSegment(wSeg, wNext2);
                                w1.WallSides[i].Segments.Remove(wNext);

                                return;
                            }
                        }

                        if (wSeg.p1.NearEqual(wSeg2.p2))
                        {
                            if (j > 0)
                            {
                                WallSegment wPrev = w1.WallSides[i].Segments[j - 1];
                                WallSegment wPrev2 = wPrev.Previous;

                                wSeg.p1.CopyValuesFrom(wPrev.p1);

                                ConnectSegment(wPrev2, wSeg);
                                w1.WallSides[i].Segments.Remove(wPrev);

                                return;
                            }
                        }
                    }
                }

                // The gap test is the same as at the Beginning, with the end-side segments of w2.
                // The first Real crossing merges the two neighbours and returns.
                for (int i = 0; i < 4; i += 2)
                {
                    if (w1.WallSides[i].Segments.Count > 1)
                    {
                        for (int j = 0; j < w1.WallSides[i].Segments.Count - 1; j++)
                        {
                            WallSegment prevWallSeg = w1.WallSides[i].Segments[j];
                            WallSegment currWallSeg = w1.WallSides[i].Segments[j + 1];
                            Line2 newLine = new Line2(prevWallSeg.p2, currWallSeg.p1);

                            Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wSeg1, newLine);

                            if (result.Hit && result.Type == Intersection2.LineIntersectionType.Real)
                            {
                                WallSegment nextWallSeg = currWallSeg.Next;

                                prevWallSeg.p2.CopyValuesFrom(currWallSeg.p2);

                                ConnectSegment(prevWallSeg, nextWallSeg);
                                w1.WallSides[i].Segments.Remove(currWallSeg);

                                return;
                            }

                            result = Intersection2.IntersectionTwoLines(wSeg2, newLine);

                            if (result.Hit && result.Type == Intersection2.LineIntersectionType.Real)
                            {
                                WallSegment nextWallSeg = currWallSeg.Next;

                                prevWallSeg.p2.CopyValuesFrom(currWallSeg.p2);

                                ConnectSegment(prevWallSeg, nextWallSeg);
                                w1.WallSides[i].Segments.Remove(currWallSeg);

                                return;
                            }
                        }
                    }
                }
            }
        }
    }
}
