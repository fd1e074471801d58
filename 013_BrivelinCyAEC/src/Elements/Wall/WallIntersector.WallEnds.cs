/*
 * Links the side segments of two walls where their ends meet, choosing a join pattern by testing
 * the corners of each wall's four-corner top-view outline against the other wall's edges and
 * outline. The code treats corners 0 and 3 as the cap at a Beginning location and corners 1 and 2
 * as the cap at an End location; edges 0–1 and 2–3 are the sides between them.
 * IntersectingWallsAreAligned takes pairs whose directions match or are opposite and tries a fixed
 * chain of handlers, most of them in both argument orders, stopping at the first that returns
 * true. WallsEndsMatch takes the remaining non-parallel pairs and hands them to crossing or
 * end-to-end handlers. Each Join handler branches on the two locations, tests corners with
 * OnLineSegment or IsPointInside under the shared Tolerance, and on a match fetches side segments
 * with getWallSegment and pairs them with addWallJointSegment, sometimes after clearing a cap
 * side's segment list.
 */
using System;
using System.Linq;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using LineIntersectionResult = Brivelin.CyMath.Geo2D.Intersection2.LineIntersectionResult;
using LineIntersectionType = Brivelin.CyMath.Geo2D.Intersection2.LineIntersectionType;

namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// Wall Ends Intersector class
    /// </summary>
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// Joins two walls whose caps lie on one line and overlap, so that a cap corner of each
        /// wall lies on the other wall's cap segment. Each location pair tries two patterns, one
        /// for each cap corner of w1, and each pattern also needs a matching cap corner of w2 on
        /// w1's cap. A match links two pairs of side segments without clearing any side. There is
        /// no thickness test, and the method returns true after both addWallJointSegment calls
        /// whatever they return, so the result depends only on the corner tests.
        /// </summary>
        private static bool JoinEndsOnOneLine(BaseWall w1, IntersectionLocation loc1st, BaseWall w2, IntersectionLocation loc2nd)
        {
            WallSegment seg1st = null;
            WallSegment seg2nd = null;
            WallSegment seg3rd = null;
            WallSegment seg4th = null;
            WallSegment segOtrWall = null;
            WallSegment segCurWall = null;
            WallSegment segCurWall2nd = null;
            WallSegment newsegCurWall = null;

            switch (loc1st)
            {
                case IntersectionLocation.Beginning:

                    switch (loc2nd)
                    {
                        // Beginning against Beginning: both caps are the 0–3 segments. Example:
                        // with w2's corner 0 at (0,300) and corner 3 at (0,0), and w1's corner 0
                        // at (0,100) and corner 3 at (0,400), w1's corner 0 lies on w2's cap and
                        // w2's corner 0 lies on w1's cap, so the caps overlap from y=100 to y=300
                        // and this first pattern links the walls.
                        case IntersectionLocation.Beginning:
                            //this edge adjacent to other Wall solid beginning edge 
                            if (w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                // The mirrored test confirms the overlap from w2's side as well;
                                // if it fails, the code does not link here but goes on to the
                                // corner-3 pattern below.
                                if (w2.TopViewEdgesIntersected[0].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    // Two joints, each pairing a segment of one wall with one of
                                    // the other: w2's side 3 with w1's side 0, then w1's side 3
                                    // with w2's side 0. The same pair of links appears in
                                    // JoinEndsWithOneCornerInside when only corner 0 of w1 is
                                    // inside w2.
                                    seg1st = getWallSegment(w1, 0, true);
                                    segOtrWall = getWallSegment(w2, 3, true);
                                    bool boperation1 = addWallJointSegment(segOtrWall,
                                                                           seg1st);

                                    seg4th = getWallSegment(w1, 3, true);
                                    segOtrWall = getWallSegment(w2, 0, true);
                                    bool boperation2 = addWallJointSegment(seg4th,
                                                                           segOtrWall);
                                    return true;
                                }
                            }

                            //other edge cross with the beginngin edge
                            if (w1.TopViewEdgesIntersected[3].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                // Second pattern, reached only when the corner-0 pattern failed:
                                // w1's corner 3 on w2's cap and w2's corner 3 on w1's cap. Caps
                                // that would satisfy both patterns are always linked by the
                                // corner-0 one above.
                                if (w2.TopViewEdgesIntersected[3].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    // Links w1's side 2 to w2's side 3, then w2's side 2 to w1's
                                    // side 3, the mirror of the corner-0 links that used sides 0
                                    // and 3.
                                    seg3rd = getWallSegment(w1, 2);
                                    segOtrWall = getWallSegment(w2, 3, true);
                                    bool boperation1 = addWallJointSegment(seg3rd,
                                                                           segOtrWall);

                                    seg4th = getWallSegment(w1, 3, true);
                                    segCurWall2nd = getWallSegment(w2, 2);
                                    bool boperation2 = addWallJointSegment(segCurWall2nd,
                                                                           seg4th);
                                    return true;
                                }
                            }
                            // Neither pattern matched: this break leaves the inner switch, the
                            // outer case breaks too, and the method returns false with both walls
                            // untouched.
                            break;

                        // Beginning of w1 against End of w2: w2's cap is now its 1–2 segment,
                        // tested with w1's corner 0 on it together with w2's corner 2 on w1's 0–3
                        // cap.
                        case IntersectionLocation.End:
                            //this edge adjacent to other Wall solid end edge 
                            if (w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                            {
                                if (w2.TopViewEdgesIntersected[2].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    // Links w2's side 1, the side the code pairs with the End cap,
                                    // to w1's side 0, then w1's side 3, its Beginning-cap side, to
                                    // w2's side 2.
                                    seg1st = getWallSegment(w1, 0, true);
                                    segOtrWall = getWallSegment(w2, 1, true);
                                    bool boperation1 = addWallJointSegment(segOtrWall,
                                                                           seg1st);

                                    seg4th = getWallSegment(w1, 3, true);
                                    segOtrWall = getWallSegment(w2, 2, true);
                                    bool boperation2 = addWallJointSegment(seg4th,
                                                                           segOtrWall);
                                    return true;
                                }
                            }

                            //other edge cross with the beginngin edge
                            if (w1.TopViewEdgesIntersected[3].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                            {
                                // Second pattern for this pair: w1's corner 3 on w2's 1–2 cap and
                                // w2's corner 1 on w1's 0–3 cap.
                                if (w2.TopViewEdgesIntersected[1].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    // Links w2's side 0 to w1's side 3, then w1's side 2 to w2's
                                    // side 1; in the first call w2's segment is passed first, in
                                    // the second w1's.
                                    seg4th = getWallSegment(w1, 3, true);
                                    newsegCurWall = getWallSegment(w2, 0);
                                    bool boperation1 = addWallJointSegment(newsegCurWall,
                                                                           seg4th);

                                    seg3rd = getWallSegment(w1, 2);
                                    segOtrWall = getWallSegment(w2, 1, true);
                                    bool boperation2 = addWallJointSegment(seg3rd,
                                                                           segOtrWall);
                                    return true;
                                }
                            }
                            break;
                    }
                    break;
                // End of w1 against Beginning of w2: w1's cap is its 1–2 segment and w2's its 0–3
                // segment; the first pattern tests w1's corner 1 and w2's corner 3.
                case IntersectionLocation.End:

                    switch (loc2nd)
                    {
                        case IntersectionLocation.Beginning:
                            //this edge adjacent to other Wall solid beginning edge 
                            if (w1.TopViewEdgesIntersected[1].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                if (w2.TopViewEdgesIntersected[3].OnLineSegment(w1.TopViewEdgesIntersected[1], w1.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    // Links w1's side 0 to w2's side 3, then w2's side 2 to w1's
                                    // side 1.
                                    seg1st = getWallSegment(w1, 0);
                                    segOtrWall = getWallSegment(w2, 3, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           segOtrWall);

                                    seg2nd = getWallSegment(w1, 1, true);
                                    segCurWall = getWallSegment(w2, 2);
                                    bool boperation2 = addWallJointSegment(segCurWall,
                                                                           seg2nd);

                                    return true;
                                }
                            }

                            //other edge cross with the beginnig edge
                            if (w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                // Second pattern: w1's corner 2 on w2's 0–3 cap and w2's corner 0
                                // on w1's 1–2 cap.
                                if (w2.TopViewEdgesIntersected[0].OnLineSegment(w1.TopViewEdgesIntersected[1], w1.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    // Links w1's side 1 to w2's side 0, then w2's side 3 to w1's
                                    // side 2.
                                    seg2nd = getWallSegment(w1, 1, true);
                                    segOtrWall = getWallSegment(w2, 0, true);
                                    bool boperation1 = addWallJointSegment(seg2nd,
                                                                           segOtrWall);

                                    seg3rd = getWallSegment(w1, 2, true);
                                    segCurWall = getWallSegment(w2, 3, true);
                                    bool boperation2 = addWallJointSegment(segCurWall,
                                                                           seg3rd);

                                    return true;
                                }
                            }
                            break;

                        // End against End: both caps are 1–2 segments. The first pattern pairs the
                        // two corner-1 points and the second the two corner-2 points, mirroring
                        // the Beginning–Beginning case.
                        case IntersectionLocation.End:
                            //this edge adjacent to other Wall solid end edge 
                            if (w1.TopViewEdgesIntersected[1].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                            {
                                if (w2.TopViewEdgesIntersected[1].OnLineSegment(w1.TopViewEdgesIntersected[1], w1.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    // Links w1's side 0 to w2's side 1, then w2's side 0 to w1's
                                    // side 1.
                                    seg1st = getWallSegment(w1, 0);
                                    segOtrWall = getWallSegment(w2, 1, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           segOtrWall);

                                    seg2nd = getWallSegment(w1, 1, true);
                                    segCurWall = getWallSegment(w2, 0);
                                    bool boperation2 = addWallJointSegment(segCurWall,
                                                                           seg2nd);
                                    return true;
                                }
                            }

                            //other edge cross with the end edge
                            if (w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                            {
                                if (w2.TopViewEdgesIntersected[2].OnLineSegment(w1.TopViewEdgesIntersected[1], w1.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    // Links w1's side 1 to w2's side 2, then w2's side 1 to w1's
                                    // side 2.
                                    seg2nd = getWallSegment(w1, 1, true);
                                    segCurWall = getWallSegment(w2, 2, true);
                                    bool boperation1 = addWallJointSegment(seg2nd,
                                                                           segCurWall);

                                    seg3rd = getWallSegment(w1, 2, true);
                                    segOtrWall = getWallSegment(w2, 1, true);
                                    bool boperation2 = addWallJointSegment(segOtrWall,
                                                                           seg3rd);
                                    return true;
                                }
                            }
                            break;
                    }
                    break;
            }

            // Reached when no pattern matched, and also for any location other than Beginning or
            // End, such as Between, since the switches have no case for it.
            return false;
        }

        /// <summary>
        /// Joins two parallel walls whose ends meet but whose thicknesses differ, so that one
        /// wall's cap sits inside or along the other wall's cap. The method returns false at once
        /// for equal thickness, because equal-thickness joins are left to JoinEndsOnOneLine and
        /// JoinSideBySideOverlap. It mutates the cap sides of both walls before linking them.
        /// </summary>
        private static bool JoinEndsOfDifferentThickness(BaseWall w1, IntersectionLocation loc1st, BaseWall w2, IntersectionLocation loc2nd)
        {
            // Thicknesses are compared with NearEqual, not ==: for example 100 against 250 goes
            // on, while 200 against 200 returns false here and leaves the pair to the other
            // handlers.
            if (Util.NearEqual(w1.Thickness, w2.Thickness))
            {
                return false;
            }

            WallSegment seg1st = null;
            WallSegment seg2nd = null;
            WallSegment newsegOtrWall = null;
            // flag records that both of w1's cap corners are inside w2's outline; it is reset at
            // the start of each case, and while it stays false the corners must instead lie on
            // w2's cap segment.
            bool flag = false;

            switch (loc1st)
            {
                case IntersectionLocation.Beginning:

                    switch (loc2nd)
                    {
                        case IntersectionLocation.Beginning:
                            flag = false;
                            // Intersects the lines through w1's side edges 0–1 and 2–3 with the
                            // line of w2's 0–3 cap. Both results must be Single for the inside
                            // test below to count; if either is not, only the on-segment fallback
                            // can let the case through.
                            LineIntersectionResult lir1a = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3]);
                            LineIntersectionResult lir2a = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3]);
                            if (lir1a.Type == LineIntersectionType.Single && lir2a.Type == LineIntersectionType.Single)
                            {
                                // Both of w1's cap corners, 0 and 3, must be inside w2's outline.
                                // A pair with just one corner inside fails this test;
                                // JoinEndsWithOneCornerInside, later in the chain, handles that
                                // case.
                                if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[0], false, false))
                                {
                                    if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[3], false, false))
                                    {
                                        flag = true;
                                    }
                                }
                            }

                            // Fallback: both of w1's cap corners must lie on w2's 0–3 cap segment
                            // within Tolerance, so w1's cap lies along w2's cap. Either failure
                            // breaks out of the inner switch and the method returns false before
                            // any side list is changed.
                            if (!flag)
                            {
                                if (!w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    break;
                                }

                                if (!w1.TopViewEdgesIntersected[3].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    break;
                                }
                            }
                            // From here both walls are changed: w1's Beginning-cap side 3 is
                            // emptied before its sides 0 and 2 are fetched, and w2's side 3 is
                            // emptied and given one new segment spanning the whole cap from corner
                            // 3 to corner 0.
                            w1.WallSides[3].Segments.Clear();
                            seg1st = getWallSegment(w1, 0, true);
                            seg2nd = getWallSegment(w1, 2);
                            w2.WallSides[3].Segments.Clear();
                            newsegOtrWall = new WallSegment(w2.WallSides[3], w2.TopViewEdgesIntersected[3], w2.TopViewEdgesIntersected[0]);
                            w2.WallSides[3].Segments.Add(newsegOtrWall);
                            // cal_LAuxSegment derives a second segment from the new cap segment.
                            // The first joint links the cap segment to w1's side 0 and the second
                            // links w1's side 2 to the derived segment, so each of w1's two side
                            // segments is joined to w2's cap, one directly and one through the
                            // derived segment.
                            WallSegment segOtrWall3a = cal_LAuxSegment(newsegOtrWall, false);
                            bool boperation1a = addWallJointSegment(newsegOtrWall,
                            seg1st);
                            bool boperation2a = addWallJointSegment(seg2nd,
                            segOtrWall3a);
                            // Returns true once the geometry tests have passed, whatever the two
                            // addWallJointSegment calls returned.
                            return true;

                        // Beginning of w1 against End of w2: the same tests as above, but against
                        // w2's 1–2 cap, so the lines are intersected with that cap and w1's
                        // corners 0 and 3 are checked on it.
                        case IntersectionLocation.End:
                            flag = false;
                            LineIntersectionResult lir1c = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2]);
                            LineIntersectionResult lir2b = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2]);


                            if (lir1c.Type == LineIntersectionType.Single && lir2b.Type == LineIntersectionType.Single)
                            {
                                if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[0], false, false))
                                {
                                    if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[3], false, false))
                                    {
                                        flag = true;
                                    }
                                }
                            }

                            if (!flag)
                            {
                                if (!w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    break;
                                }

                                if (!w1.TopViewEdgesIntersected[3].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    break;
                                }
                            }

                            // Same linking as the Beginning–Beginning case, except that w2's
                            // End-cap side 1 is the one replaced, with a segment running from
                            // corner 1 to corner 2.
                            w1.WallSides[3].Segments.Clear();
                            seg1st = getWallSegment(w1, 0, true);
                            seg2nd = getWallSegment(w1, 2);
                            w2.WallSides[1].Segments.Clear();
                            newsegOtrWall = new WallSegment(w2.WallSides[1],
                                                       w2.TopViewEdgesIntersected[1],
                                                       w2.TopViewEdgesIntersected[2]);
                            w2.WallSides[1].Segments.Add(newsegOtrWall);
                            WallSegment newSegOtrWall3a = cal_LAuxSegment(newsegOtrWall, false);
                            bool boperation1b = addWallJointSegment(newsegOtrWall,
                                                                    seg1st);
                            bool boperation2b = addWallJointSegment(seg2nd,
                                                                    newSegOtrWall3a);
                            return true;
                    }
                    break;
                // End of w1: the tests use w1's end corners 1 and 2, while the intersected lines
                // are still w1's side edges 0–1 and 2–3.
                case IntersectionLocation.End:
                    switch (loc2nd)
                    {
                        case IntersectionLocation.Beginning:
                            flag = false;

                            LineIntersectionResult lir1b = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3]);
                            LineIntersectionResult lir2c = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3]);


                            if (lir1b.Type == LineIntersectionType.Single && lir2c.Type == LineIntersectionType.Single)
                            {
                                if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[1], false, false))
                                {
                                    if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[2], false, false))
                                    {
                                        flag = true;
                                    }
                                }
                            }

                            if (!flag)
                            {
                                if (!w1.TopViewEdgesIntersected[1].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    break;
                                }

                                if (!w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    break;
                                }
                            }

                            // w1's End-cap side 1 is cleared instead of side 3, and the joint
                            // order is reversed against the Beginning cases: w1's side 0 is linked
                            // to the derived segment and the new cap segment to w1's side 2.
                            w1.WallSides[1].Segments.Clear();
                            seg1st = getWallSegment(w1, 0, false);
                            seg2nd = getWallSegment(w1, 2, true);

                            w2.WallSides[3].Segments.Clear();
                            newsegOtrWall = new WallSegment(w2.WallSides[3], w2.TopViewEdgesIntersected[3], w2.TopViewEdgesIntersected[0]);
                            w2.WallSides[3].Segments.Add(newsegOtrWall);
                            WallSegment segOtrWall3a = cal_LAuxSegment(newsegOtrWall, false);
                            bool boperation1a = addWallJointSegment(seg1st,
                                                                    segOtrWall3a);
                            bool boperation2a = addWallJointSegment(newsegOtrWall, seg2nd);
                            return true;

                        // End against End: w1's corners 1 and 2 are checked against w2's 1–2 cap,
                        // and both walls' side 1 lists are the ones cleared.
                        case IntersectionLocation.End:
                            flag = false;
                            LineIntersectionResult lir1d = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2]);
                            LineIntersectionResult lir2d = Intersection2.IntersectionTwoLines(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2]);
                            if (lir1d.Type == LineIntersectionType.Single && lir2d.Type == LineIntersectionType.Single)
                            {
                                if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[1], false, false))
                                {
                                    if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[2], false, false))
                                    {
                                        flag = true;
                                    }
                                }
                            }

                            if (!flag)
                            {
                                if (!w1.TopViewEdgesIntersected[1].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    break;
                                }

                                if (!w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[1], w2.TopViewEdgesIntersected[2], false, Tolerance))
                                {
                                    break;
                                }
                            }

                            w1.WallSides[1].Segments.Clear();
                            seg1st = getWallSegment(w1, 0, false);
                            seg2nd = getWallSegment(w1, 2, true);
                            // w2's side 1 is replaced by a single segment from corner 1 to corner
                            // 2, then linked the same way as in the End–Beginning case.
                            w2.WallSides[1].Segments.Clear();
                            newsegOtrWall = new WallSegment(w2.WallSides[1],
                                                       w2.TopViewEdgesIntersected[1],
                                                       w2.TopViewEdgesIntersected[2]);
                            w2.WallSides[1].Segments.Add(newsegOtrWall);
                            WallSegment newSegOtrWall3a = cal_LAuxSegment(newsegOtrWall, false);
                            bool boperation1b = addWallJointSegment(seg1st,
                                                                    newSegOtrWall3a);
                            bool boperation2b = addWallJointSegment(newsegOtrWall, seg2nd);
                            return true;
                    }
                    break;
            }

            // Reached after any break or for a location other than Beginning or End. No side list
            // has been cleared on this path, because in every case the clearing comes after the
            // last break test.
            return false;
        }

        /// <summary>
        /// Joins two walls where exactly one of w1's cap corners lies inside w2's top-view outline.
        /// For each location pair it tests the two cap corners in turn, each branch needing one
        /// corner inside and the other outside, so the branches exclude each other and both-inside
        /// or both-outside returns false. The chosen branch links two pairs of side segments
        /// without clearing any side; there is no thickness test, and the direction check is made
        /// by IntersectingWallsAreAligned before this is called.
        /// </summary>
        private static bool JoinEndsWithOneCornerInside(BaseWall w1, IntersectionLocation loc1st, BaseWall w2, IntersectionLocation loc2nd)
        {
            WallSegment seg1st = null;
            WallSegment seg2nd = null;
            WallSegment seg3rd = null;
            WallSegment seg4th = null;

            switch (loc1st)
            {
                case IntersectionLocation.Beginning:
                    switch (loc2nd)
                    {
                        case IntersectionLocation.Beginning:
                            // Corner 0 inside and corner 3 outside. Example: if w2's outline spans
                            // y from 0 to 200 and w1's corner 0 is at y=150 while corner 3 is at
                            // y=350, both within w2's x range, this branch links w2's side 3 to
                            // w1's side 0 and w1's side 3 to w2's side 0, the same links as
                            // JoinEndsOnOneLine's corner-0 pattern.
                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[0], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[3], false, false))
                                {
                                    seg1st = getWallSegment(w1, 0, true);
                                    seg2nd = getWallSegment(w1, 3, true);
                                    seg3rd = getWallSegment(w2, 0, true);
                                    seg4th = getWallSegment(w2, 3, true);
                                    bool boperation1 = addWallJointSegment(seg4th,
                                                                           seg1st);
                                    bool boperation2 = addWallJointSegment(seg2nd,
                                                                           seg3rd);
                                    return true;
                                }
                            }

                            // Mirror case, corner 3 inside and corner 0 outside: w1's side 2 is
                            // linked to w2's side 3 and w2's side 2 to w1's side 3.
                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[3], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[0], false, false))
                                {
                                    seg1st = getWallSegment(w1, 2);
                                    seg2nd = getWallSegment(w1, 3, true);
                                    seg3rd = getWallSegment(w2, 2);
                                    seg4th = getWallSegment(w2, 3, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           seg4th);
                                    bool boperation2 = addWallJointSegment(seg3rd,
                                                                           seg2nd);
                                    return true;
                                }
                            }
                            break;

                        // Against w2's End: the same two corner tests on w1's corners 0 and 3, but
                        // the joints use w2's sides 1 and 2 in the first branch and sides 0 and 1
                        // in the second.
                        case IntersectionLocation.End:
                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[0], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[3], false, false))
                                {
                                    seg1st = getWallSegment(w1, 0, true);
                                    seg2nd = getWallSegment(w1, 3, true);
                                    seg3rd = getWallSegment(w2, 1, true);
                                    seg4th = getWallSegment(w2, 2, true);
                                    bool boperation1 = addWallJointSegment(seg3rd,
                                                                           seg1st);
                                    bool boperation2 = addWallJointSegment(seg2nd,
                                                                           seg4th);
                                    return true;
                                }
                            }

                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[3], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[0], false, false))
                                {
                                    seg1st = getWallSegment(w1, 2);
                                    seg2nd = getWallSegment(w1, 3, true);
                                    seg3rd = getWallSegment(w2, 0);
                                    seg4th = getWallSegment(w2, 1, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           seg4th);
                                    bool boperation2 = addWallJointSegment(seg3rd,
                                                                           seg2nd);
                                    return true;
                                }
                            }
                            break;
                    }
                    break;
                case IntersectionLocation.End:
                    switch (loc2nd)
                    {
                        // End of w1: the corners tested are 1 and 2. Corner 1 inside links w1's
                        // side 0 to w2's side 3 and w2's side 2 to w1's side 1.
                        case IntersectionLocation.Beginning:
                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[1], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[2], false, false))
                                {
                                    seg1st = getWallSegment(w1, 0);
                                    seg2nd = getWallSegment(w1, 1, true);
                                    seg3rd = getWallSegment(w2, 2);
                                    seg4th = getWallSegment(w2, 3, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           seg4th);
                                    bool boperation2 = addWallJointSegment(seg3rd,
                                                                           seg2nd);
                                    return true;
                                }
                            }

                            // Corner 2 inside and corner 1 outside: w1's side 1 is linked to w2's
                            // side 0 and w2's side 3 to w1's side 2.
                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[2], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[1], false, false))
                                {
                                    seg1st = getWallSegment(w1, 1, true);
                                    seg2nd = getWallSegment(w1, 2, true);
                                    seg3rd = getWallSegment(w2, 0, true);
                                    seg4th = getWallSegment(w2, 3, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           seg3rd);
                                    bool boperation2 = addWallJointSegment(seg4th,
                                                                           seg2nd);
                                    return true;
                                }
                            }
                            break;

                        // End against End: corner 1 inside links through w2's sides 0 and 1,
                        // corner 2 inside through w2's sides 1 and 2.
                        case IntersectionLocation.End:
                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[1], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[2], false, false))
                                {
                                    seg1st = getWallSegment(w1, 0);
                                    seg2nd = getWallSegment(w1, 1, true);
                                    seg3rd = getWallSegment(w2, 0);
                                    seg4th = getWallSegment(w2, 1, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           seg4th);
                                    bool boperation2 = addWallJointSegment(seg3rd,
                                                                           seg2nd);
                                    return true;
                                }
                            }

                            if (w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[2], false, false))
                            {
                                if (!w2.TopViewEdgesIntersected.IsPointInside(w1.TopViewEdgesIntersected[1], false, false))
                                {
                                    seg1st = getWallSegment(w1, 1, true);
                                    seg2nd = getWallSegment(w1, 2, true);
                                    seg3rd = getWallSegment(w2, 1, true);
                                    seg4th = getWallSegment(w2, 2, true);
                                    bool boperation1 = addWallJointSegment(seg1st,
                                                                           seg4th);
                                    bool boperation2 = addWallJointSegment(seg3rd,
                                                                           seg2nd);
                                    return true;
                                }
                            }
                            break;
                    }
                    break;
            }

            // Also reached when both or neither cap corners of w1 are inside w2's outline.
            return false;
        }

        /// <summary>
        /// Joins two parallel walls of equal thickness that lie side by side and overlap, so that
        /// each wall's cap corners sit on the other wall's long sides. It returns false at once
        /// when the thicknesses differ, leaving those pairs to JoinEndsOfDifferentThickness.
        /// </summary>
        private static bool JoinSideBySideOverlap(BaseWall w1, IntersectionLocation loc1st, BaseWall w2, IntersectionLocation loc2nd)
        {
            if (!Util.NearEqual(w1.Thickness, w2.Thickness))
            {
                return false;
            }
            // Each case needs four on-segment tests, all under Tolerance: two of w1's cap corners
            // on w2's side edges and two of w2's cap corners on w1's side edges. The nesting means
            // any single failure falls to that case's break and nothing changes.
            WallSegment seg1st = null;
            WallSegment seg2nd = null;
            WallSegment seg3rd = null;
            WallSegment seg4th = null;

            switch (loc1st)
            {
                case IntersectionLocation.Beginning:
                    switch (loc2nd)
                    {
                        case IntersectionLocation.Beginning:
                            // Beginning against Beginning crosses the edges: w1's corner 0 on w2's
                            // 2–3 edge and corner 3 on w2's 0–1 edge, while w2's corner 0 lies on
                            // w1's 2–3 edge and corner 3 on w1's 0–1 edge.
                            if (w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                if (w1.TopViewEdgesIntersected[3].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], false, Tolerance))
                                {
                                    if (w2.TopViewEdgesIntersected[0].OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                    {
                                        if (w2.TopViewEdgesIntersected[3].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance))
                                        {
                                            // Both Beginning-cap sides are emptied before the
                                            // segments are fetched, then w2's side 2 is linked to
                                            // w1's side 0 and w1's side 2 to w2's side 0.
                                            w1.WallSides[3].Segments.Clear();
                                            w2.WallSides[3].Segments.Clear();

                                            seg1st = getWallSegment(w1, 0, true);
                                            seg2nd = getWallSegment(w1, 2);

                                            seg3rd = getWallSegment(w2, 0, true);
                                            seg4th = getWallSegment(w2, 2);

                                            bool boperation3 = addWallJointSegment(seg4th,
                                                                                           seg1st);

                                            bool boperation4 = addWallJointSegment(seg2nd,
                                                                                           seg3rd);
                                            return true;
                                        }
                                    }
                                }
                            }
                            break;

                        // Against w2's End the edges pair straight rather than crossed: w1's
                        // corner 0 on w2's 0–1 edge and corner 3 on w2's 2–3 edge, with w2's
                        // corners 1 and 2 on w1's 0–1 and 2–3 edges.
                        case IntersectionLocation.End:
                            if (w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], false, Tolerance))
                            {
                                if (w1.TopViewEdgesIntersected[3].OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    if (w2.TopViewEdgesIntersected[1].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance))
                                    {
                                        if (w2.TopViewEdgesIntersected[2].OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                        {
                                            // w2's End-cap side 1 is cleared here; the joints link
                                            // w2's side 0 to w1's side 0 and w1's side 2 to w2's
                                            // side 2.
                                            w1.WallSides[3].Segments.Clear();
                                            w2.WallSides[1].Segments.Clear();

                                            seg1st = getWallSegment(w1, 0, true);
                                            seg2nd = getWallSegment(w1, 2);

                                            seg3rd = getWallSegment(w2, 0);
                                            seg4th = getWallSegment(w2, 2, true);

                                            bool boperation3 = addWallJointSegment(seg3rd,
                                                                                           seg1st);

                                            bool boperation4 = addWallJointSegment(seg2nd,
                                                                                           seg4th);
                                            return true;
                                        }
                                    }
                                }
                            }
                            break;
                    }
                    break;
                case IntersectionLocation.End:
                    switch (loc2nd)
                    {
                        // End of w1 against Beginning of w2, again straight: w1's corners 1 and 2
                        // on w2's 0–1 and 2–3 edges, and w2's corners 0 and 3 on w1's 0–1 and 2–3
                        // edges.
                        case IntersectionLocation.Beginning:
                            if (w1.TopViewEdgesIntersected[1].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], false, Tolerance))
                            {
                                if (w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], false, Tolerance))
                                {
                                    if (w2.TopViewEdgesIntersected[0].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance))
                                    {
                                        if (w2.TopViewEdgesIntersected[3].OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                        {
                                            // Clears w1's side 1 and w2's side 3, then links w1's
                                            // side 0 to w2's side 0 and w2's side 2 to w1's side
                                            // 2.
                                            w1.WallSides[1].Segments.Clear();
                                            w2.WallSides[3].Segments.Clear();

                                            seg1st = getWallSegment(w1, 0, false);
                                            seg2nd = getWallSegment(w1, 2, true);

                                            seg3rd = getWallSegment(w2, 0, true);
                                            seg4th = getWallSegment(w2, 2, false);

                                            bool operation1 = addWallJointSegment(seg1st,
                                                                                       seg3rd);

                                            bool operation2 = addWallJointSegment(seg4th,
                                                                                       seg2nd);
                                            return true;
                                        }
                                    }
                                }
                            }
                            break;

                        // End against End crosses the edges like Beginning against Beginning: w1's
                        // corner 1 on w2's 2–3 edge and corner 2 on w2's 0–1 edge, with w2's
                        // corners 1 and 2 on w1's 2–3 and 0–1 edges.
                        case IntersectionLocation.End:
                            if (w1.TopViewEdgesIntersected[1].OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                if (w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], false, Tolerance))
                                {
                                    if (w2.TopViewEdgesIntersected[1].OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance))
                                    {
                                        if (w2.TopViewEdgesIntersected[2].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance))
                                        {
                                            w1.WallSides[1].Segments.Clear();
                                            w2.WallSides[1].Segments.Clear();

                                            seg1st = getWallSegment(w1, 0, false);
                                            seg2nd = getWallSegment(w1, 2, true);

                                            seg3rd = getWallSegment(w2, 0, false);
                                            seg4th = getWallSegment(w2, 2, true);

                                            // Both End-cap sides are cleared; w2's side 0 is then
                                            // linked to w1's side 2, and afterwards w1's side 0 to
                                            // w2's side 2.
                                            bool operation2 = addWallJointSegment(seg3rd,
                                                                                       seg2nd);

                                            bool operation1 = addWallJointSegment(seg1st,
                                                                                       seg4th);
                                            return true;
                                        }
                                    }
                                }
                            }
                            break;
                    }
                    break;
            }
            // Reached when any of the four tests fails or the location is neither Beginning nor
            // End; the clearing only happens after all four tests pass.
            return false;
        }

        /// <summary>
        /// Joins two walls where a cap corner of each lies on a side edge of the other. Each case
        /// checks one corner of w1 against one side edge of w2 and one corner of w2 against one
        /// side edge of w1, breaking out on the first failure; when both pass, two joints link each
        /// wall's cap side to a side of the other. No side list is cleared, and there is no
        /// thickness test.
        /// </summary>
        private static bool JoinCornerToSide(BaseWall w1, IntersectionLocation loc1st, BaseWall w2, IntersectionLocation loc2nd)
        {
            WallSegment seg1st = null;
            WallSegment seg2nd = null;
            WallSegment seg3rd = null;
            WallSegment seg4th = null;
            WallSegment seg1sta = null;
            WallSegment seg2nda = null;

            switch (loc1st)
            {
                case IntersectionLocation.Beginning:

                    switch (loc2nd)
                    {
                        case IntersectionLocation.Beginning:
                            // Beginning against Beginning: w1's corner 0 must lie on w2's 0–1 edge
                            // and w2's corner 0 on w1's 0–1 edge, so the two 0–1 edges run along
                            // each other with each wall's corner 0 on the other's edge.
                            if (!w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], false, Tolerance))
                            {
                                break;
                            }

                            if (!w2.TopViewEdgesIntersected[0].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance))
                            {
                                break;
                            }

                            seg1st = getWallSegment(w1, 0, true);
                            seg2nd = getWallSegment(w1, 3, true);

                            seg3rd = getWallSegment(w2, 0, true);

                            seg4th = getWallSegment(w2, 3, true);

                            // Links w1's side 3 to w2's side 0, then w2's side 3 to w1's side 0.
                            bool operation1 = addWallJointSegment(seg2nd,
                                                                           seg3rd);
                            bool operation2 = addWallJointSegment(seg4th,
                                                                           seg1st);

                            return true;

                        // Against w2's End: w1's corner 0 on w2's 2–3 edge and w2's corner 2 on
                        // w1's 0–1 edge.
                        case IntersectionLocation.End:
                            if (!w1.TopViewEdgesIntersected[0].OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                break;
                            }

                            if (!w2.TopViewEdgesIntersected[2].OnLineSegment(w1.TopViewEdgesIntersected[0], w1.TopViewEdgesIntersected[1], false, Tolerance))
                            {
                                break;
                            }

                            seg1st = getWallSegment(w1, 0, true);
                            seg2nd = getWallSegment(w1, 3, true);

                            seg1sta = getWallSegment(w2, 1, true);

                            seg2nda = getWallSegment(w2, 2, true);

                            // Links w1's side 3 to w2's side 2, then w2's side 1 to w1's side 0.
                            bool operation3 = addWallJointSegment(seg2nd,
                                                                   seg2nda);
                            bool operation4 = addWallJointSegment(seg1sta,
                                                                   seg1st);
                            return true;
                    }

                    break;
                case IntersectionLocation.End:
                    switch (loc2nd)
                    {
                        case IntersectionLocation.Beginning:
                            // End of w1 against Beginning of w2: w1's corner 2 on w2's 0–1 edge
                            // and w2's corner 0 on w1's 2–3 edge.
                            if (!w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[0], w2.TopViewEdgesIntersected[1], false, Tolerance))
                            {
                                break;
                            }

                            if (!w2.TopViewEdgesIntersected[0].OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                break;
                            }

                            seg1st = getWallSegment(w1, 1, true);
                            seg2nd = getWallSegment(w1, 2, true);

                            seg3rd = getWallSegment(w2, 0, true);
                            seg4th = getWallSegment(w2, 3, true);

                            // Links w1's side 1 to w2's side 0, then w2's side 3 to w1's side 2.
                            bool operation1 = addWallJointSegment(seg1st,
                                                                           seg3rd);
                            bool operation2 = addWallJointSegment(seg4th,
                                                                           seg2nd);

                            return true;

                        case IntersectionLocation.End:
                            // End against End: w1's corner 2 on w2's 2–3 edge and w2's corner 2 on
                            // w1's 2–3 edge, so the two 2–3 edges run along each other.
                            if (!w1.TopViewEdgesIntersected[2].OnLineSegment(w2.TopViewEdgesIntersected[2], w2.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                break;
                            }

                            if (!w2.TopViewEdgesIntersected[2].OnLineSegment(w1.TopViewEdgesIntersected[2], w1.TopViewEdgesIntersected[3], false, Tolerance))
                            {
                                break;
                            }

                            seg1st = getWallSegment(w1, 1, true);
                            seg2nd = getWallSegment(w1, 2, true);

                            seg1sta = getWallSegment(w2, 1, true);
                            seg2nda = getWallSegment(w2, 2, true);

                            // Each wall's side 1 is linked to the other wall's side 2: w1's first,
                            // then w2's.
                            bool operation3 = addWallJointSegment(seg1st,
                                                                   seg2nda);
                            bool operation4 = addWallJointSegment(seg1sta,
                                                                   seg2nd);
                            return true;
                    }
                    break;
            }

            // Reached when either test fails or the location is neither Beginning nor End.
            return false;
        }

        /// <summary>
        /// Determines if intersecting walls are aligned.
        /// </summary>
        /// <param name="w1">The w1.</param>
        /// <param name="l1">The l1.</param>
        /// <param name="w2">The w2.</param>
        /// <param name="l2">The l2.</param>
        /// <returns>
        /// 	<c>true</c> if the specified intersecting walls are aligned; otherwise, <c>false</c>.
        /// </returns>
        private static bool IntersectingWallsAreAligned(BaseWall w1, IntersectionLocation l1, BaseWall w2, IntersectionLocation l2)
        {
            // we count case when walls are parsllel but shifted
            if (!w1.Direction.NearEqual(w2.Direction, Tolerance))
            {
                // Directions must match as they are or reversed. For w1 along (1,0) and w2 along
                // (-1,0) the first test fails, the inverted (1,0) passes and the pair goes on; w2
                // along (0,1) fails both and returns false.
                if (!w1.Direction.NearEqual(w2.Direction.Inverted(), Tolerance))
                {
                    return false;
                }
            }

            // Handlers run in a fixed order and the first true stops the chain. Several of them
            // add joints or clear side lists before returning true, so reordering these calls
            // changes which join is made for a pair that fits more than one pattern.
            if (IntersectMatchingEnds(w1, l1, w2, l2))
            {
                return true;
            }

            // IntersectCornerOnEdge is tried with w1 first and then with w2 first;
            // IntersectMatchingEnds is tried only once.
            if (IntersectCornerOnEdge(w1, l1, w2, l2))
            {
                return true;
            }

            if (IntersectCornerOnEdge(w2, l2, w1, l1))
            {
                return true;
            }

            // The WallIntersector handlers are also run in both orders for the same reason.
            // JoinEndsOfDifferentThickness and JoinSideBySideOverlap split the pairs between them by thickness,
            // so for any pair at most one of them can succeed.
            if (JoinEndsOnOneLine(w1, l1, w2, l2))
            {
                return true;
            }

            // With the walls swapped, the handler tests w2's cap corners first and passes the
            // segments in swapped order, so a pattern found only when starting from w2 is still
            // caught.
            if (JoinEndsOnOneLine(w2, l2, w1, l1))
            {
                return true;
            }

            // JoinEndsOfDifferentThickness checks whether w1's cap lies inside or along w2's cap,
            // so the swapped call covers the case where w2's cap is the one inside or along w1's.
            if (JoinEndsOfDifferentThickness(w1, l1, w2, l2))
            {
                return true;
            }

            if (JoinEndsOfDifferentThickness(w2, l2, w1, l1))
            {
                return true;
            }

            // This runs after the thickness handler, so when thicknesses differ a cap with both
            // corners inside the other wall may already have been taken there.
            if (JoinEndsWithOneCornerInside(w1, l1, w2, l2))
            {
                return true;
            }

            if (JoinEndsWithOneCornerInside(w2, l2, w1, l1))
            {
                return true;
            }

            if (JoinSideBySideOverlap(w1, l1, w2, l2))
            {
                return true;
            }

            if (JoinSideBySideOverlap(w2, l2, w1, l1))
            {
                return true;
            }

            // JoinCornerToSide is the last pattern tried before the method reports that no aligned
            // join was made.
            if (JoinCornerToSide(w1, l1, w2, l2))
            {
                return true;
            }

            if (JoinCornerToSide(w2, l2, w1, l1))
            {
                return true;
            }

            // No handler matched. The Join methods in this class change nothing on a path that
            // returns false.
            return false;
        }

        /// <summary>
        /// Walls the ends match.
        /// </summary>
        /// <param name="w1">The w1.</param>
        /// <param name="l1">The l1.</param>
        /// <param name="w2">The w2.</param>
        /// <param name="l2">The l2.</param>
        /// <returns>
        /// 	<c>true</c> if the specified w1 is walls ends match; otherwise, <c>false</c>.
        /// </returns>
        private static bool WallsEndsMatch(BaseWall w1, IntersectionLocation l1, BaseWall w2, IntersectionLocation l2)
        {
            // Uses the same two direction tests and Tolerance as IntersectingWallsAreAligned, but
            // with the opposite outcome: a parallel or opposite pair returns false here, so
            // exactly one of the two methods gets past its direction test for any pair.
            if (w1.Direction.NearEqual(w2.Direction, Tolerance) || w1.Direction.NearEqual(w2.Direction.Inverted(), Tolerance))
            {
                return false;
            }
            // When either wall is met partway along (Between), IntersectCrossingWalls's result is returned.
            if (l1 == IntersectionLocation.Between || l2 == IntersectionLocation.Between)
            {
                // A pair with both locations Between takes this path too.
                return IntersectCrossingWalls(w1, l1, w2, l2);
            }
            else
            {
                // Both walls meet at an end. The result is always true here once IntersectNonParallelEnds has run.
                IntersectNonParallelEnds(w1, l1, w2, l2);
                return true;
            }
        }
    }
}
