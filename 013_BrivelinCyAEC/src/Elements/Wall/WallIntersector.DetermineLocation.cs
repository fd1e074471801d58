using System;
using Geo2D = Brivelin.CyMath.Geo2D;


namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// Contains logic to intersect walls in such a way that their parent floors are unaffected.
    /// </summary>
    public sealed partial class WallIntersector
    {


        /// <summary>
        /// Determines the cut location of wall M in respect to wall L. Both camber laterals need to be intersected first.
        /// </summary>
        private static IntersectionLocation DetermineLocation(BaseWall L, BaseWall M)
        {
            //01

            Brivelin.CyMath.Geo2D.Intersection2.LineIntersectionResult res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[0], L.TopViewEdgesIntersected[1], M.TopViewEdgesIntersected[0], M.TopViewEdgesIntersected[1]);

            // Pass 01 compares L's edge 0-1 with M's edge 0-1. Each of the four passes pairs one
            // of L's two edge lines (points 0-1 or 2-3) with one of M's, and only the first
            // AIntersectBSegmentRange result opens a pass. Passes that do not return fall through
            // to the next.
            if (res.Hit)
            {
                if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange)
                {
                    //so far, the two walls at the beginning cross inside L.
                    //we need to check if they also intersect outside L
                    Brivelin.CyMath.Vector2 interps = res.IntersectionPoint;
                    // res is reused for the follow-up tests. interps keeps the first crossing so
                    // the parallel cases below can still measure along L from it.
                    res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[0], L.TopViewEdgesIntersected[1], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);

                    if (res.Hit)
                    {
                        // A crossing of M's other edge, inside either segment, means M runs
                        // through the interior of L rather than stopping at one of L's ends.
                        if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                            res.Type == Geo2D.Intersection2.LineIntersectionType.ASegmentIntersectB)
                        {
                            return IntersectionLocation.Between;
                        }
                        else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                        {
                            //check which is the middle of the parent L
                            double lhalf = L.TopViewEdgesIntersected[0].GetDistanceTo(L.TopViewEdgesIntersected[1]) / 2;
                            // The crossing point is placed against half the length of L's edge.
                            // For example, an edge length of 10 gives lhalf 5, and a distance of 5
                            // counts as Beginning because the test is inclusive.
                            double lhalftopoint = L.TopViewEdgesIntersected[0].GetDistanceTo(interps);

                            // The two branches cover every real distance. If a distance is NaN,
                            // neither returns, and the code goes on to the next test.
                            if (lhalftopoint <= lhalf)
                                return IntersectionLocation.Beginning;
                            else if (lhalftopoint > lhalf)
                                return IntersectionLocation.End;
                        }
                    }

                    //check if the first segment's end crosses any of L's cut walls
                    //_______________L___________ _ _ _ _ _
                    //L's cut line begins at the bottom line
                    //_______
                    //        |TESTSEGMENT|
                    //
                    //
                    res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[0], M.TopViewEdgesIntersected[1]);
                    // If this test returns nothing, res is left holding this result. The
                    // recomputed call below overwrites it with the same edge pair.
                    if (res.Hit)
                    {
                        // This accepts BSegmentIntersectA rather than ASegmentIntersectB, because
                        // M's edge is argument B here.
                        if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                            res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                        {
                            return IntersectionLocation.Between;
                        }
                        else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                        {
                            //check which is the middle of the parent L
                            double lhalf = L.TopViewEdgesIntersected[2].GetDistanceTo(L.TopViewEdgesIntersected[3]) / 2;
                            double lhalftopoint = L.TopViewEdgesIntersected[2].GetDistanceTo(interps);

                            if (lhalftopoint <= lhalf)
                                return IntersectionLocation.Beginning;
                            else if (lhalftopoint > lhalf)
                                return IntersectionLocation.End;
                        }
                    }

                    //check if the second segment's end crosses any of L's cut walls
                    //____________L______________ _ _
                    //                         _     _
                    //      Segment cut line beg    t _ 
                    //                              o
                    //______________   egins here  _ __
                    //             |TESTSEGMENT|
                    //
                    //
                    res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[0], M.TopViewEdgesIntersected[1]);
                    // Only BSegmentIntersectA returns here. A Parallel result is handled by the
                    // direction test below, and any other type falls through to pass 02.
                    if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                    {
                        return IntersectionLocation.Between;
                    }

                    //check if first opening is at the beginning edge of the parent L
                    /*  |(O)IIIIIIIIIIL(O)|          */
                    /*  |            _ ^  |
                     *  +         / _   |__|
                     *           |
                     *  
                     */
                    if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                    {
                        // Both vectors are normalized, so only direction is compared, not length.
                        Brivelin.CyMath.Vector2 opening = M.TopViewEdgesIntersected[1].SubtractNormalized(M.TopViewEdgesIntersected[0]);
                        Brivelin.CyMath.Vector2 lRange = res.IntersectionPoint.SubtractNormalized(M.TopViewEdgesIntersected[0]);

                        // If the parallel result's point lies in M's own 0-to-1 direction, this
                        // branch gives End. Otherwise it gives Beginning.
                        if (opening.NearEqual(lRange))
                        {
                            return IntersectionLocation.End;
                        }
                        else
                        {
                            return IntersectionLocation.Beginning;
                        }
                    }

                }
            }

            //02 up part
            res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[0], M.TopViewEdgesIntersected[1]);

            // Pass 02 compares L's edge 2-3 with M's edge 0-1. It runs whenever pass 01 returned
            // nothing, including when pass 01 never hit.
            if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange)
            {
                //so far, the two walls at the beginning cross inside L.
                //we need to check if they also intersect outside L
                Brivelin.CyMath.Vector2 interps = res.IntersectionPoint;
                // The follow-up test uses M's other edge, 2-3, against the same L edge 2-3.
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);

                if (res.Hit)
                {
                    if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                        res.Type == Geo2D.Intersection2.LineIntersectionType.ASegmentIntersectB)
                    {
                        return IntersectionLocation.Between;
                    }
                    else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                    {
                        //check which is the middle of the parent L
                        double lhalf = L.TopViewEdgesIntersected[2].GetDistanceTo(L.TopViewEdgesIntersected[3]) / 2;
                        // Distances here are measured from L's point 2, not point 0.
                        double lhalftopoint = L.TopViewEdgesIntersected[2].GetDistanceTo(interps);

                        // The mapping is the reverse of pass 01. A point within the first half
                        // measured from point 2 yields End, and one beyond it yields Beginning.
                        if (lhalftopoint <= lhalf)
                            return IntersectionLocation.End;

                        else if (lhalftopoint > lhalf)
                            return IntersectionLocation.Beginning;

                    }
                }

                //check if the first segment's end crosses any of L's cut walls
                //_______________L___________ _ _ _ _ _
                //L's cut line begins at the bottom line
                //_______
                //        |TESTSEGMENT|
                //
                //
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[0], L.TopViewEdgesIntersected[1], M.TopViewEdgesIntersected[0], M.TopViewEdgesIntersected[1]);
                // This switches to L's edge 0-1 against M's edge 0-1. The parallel case below
                // still measures from L's point 2, against half of edge 2-3.
                if (res.Hit)
                {
                    if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                        res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                    {
                        return IntersectionLocation.Between;
                    }
                    else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                    {
                        //check which is the middle of the parent L
                        double lhalf = L.TopViewEdgesIntersected[2].GetDistanceTo(L.TopViewEdgesIntersected[3]) / 2;
                        double lhalftopoint = L.TopViewEdgesIntersected[2].GetDistanceTo(interps);

                        // This uses the same reversed mapping as the parallel case above, measured
                        // from point 2.
                        if (lhalftopoint <= lhalf)
                            return IntersectionLocation.End;

                        else if (lhalftopoint > lhalf)
                            return IntersectionLocation.Beginning;

                    }
                }

                //check if the second segment's end crosses any of L's cut walls
                //____________L______________ _ _
                //                         _     _
                //      Segment cut line beg    t _ 
                //                              o
                //______________   egins here  _ __
                //             |TESTSEGMENT|
                //
                //
                if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                {
                    // If the previous test did not return, res still holds the L 0-1 / M 0-1
                    // result. Only BSegmentIntersectA reaches this return.
                    return IntersectionLocation.Between;
                }

                //check if first opening is at the beginning edge of the parent L
                /*  |(O)IIIIIIIIIIL(O)|          */
                /*  |            _ ^  |
                 *  +         / _   |__|
                 *           |
                 *  
                 */
                if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                {
                    // The direction test uses M's 0-to-1 direction, the same as in pass 01, so the
                    // same End/Beginning mapping applies.
                    Brivelin.CyMath.Vector2 opening = M.TopViewEdgesIntersected[1].SubtractNormalized(M.TopViewEdgesIntersected[0]);
                    Brivelin.CyMath.Vector2 lRange = res.IntersectionPoint.SubtractNormalized(M.TopViewEdgesIntersected[0]);

                    if (opening.NearEqual(lRange))
                    {
                        return IntersectionLocation.End;
                    }
                    else
                    {
                        return IntersectionLocation.Beginning;
                    }
                }

            }



            //03
            res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[0], L.TopViewEdgesIntersected[1], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);

            // Pass 03 compares L's edge 0-1 with M's edge 2-3.
            if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange)
            {
                //so far, the two walls at the beginning cross inside L.
                //we need to check if they also intersect outside L
                Brivelin.CyMath.Vector2 interps = res.IntersectionPoint;
                // The follow-up test uses M's edge 0-1 against the same L edge 0-1.
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[0], L.TopViewEdgesIntersected[1], M.TopViewEdgesIntersected[0], M.TopViewEdgesIntersected[1]);

                if (res.Hit)
                {
                    if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                        res.Type == Geo2D.Intersection2.LineIntersectionType.ASegmentIntersectB)
                    {
                        return IntersectionLocation.Between;
                    }
                    else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                    {
                        //check which is the middle of the parent L
                        double lhalf = L.TopViewEdgesIntersected[0].GetDistanceTo(L.TopViewEdgesIntersected[1]) / 2;
                        // Distances here are measured from L's point 0, with the same mapping as
                        // pass 01: the first half gives Beginning.
                        double lhalftopoint = L.TopViewEdgesIntersected[0].GetDistanceTo(interps);

                        if (lhalftopoint <= lhalf)
                            return IntersectionLocation.Beginning;

                        else if (lhalftopoint > lhalf)
                            return IntersectionLocation.End;
                    }
                }

                //check if the first segment's end crosses any of L's cut walls
                //_______________L___________ _ _ _ _ _
                //L's cut line begins at the bottom line
                //_______
                //        |TESTSEGMENT|
                //
                //
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);
                // This test pairs L's edge 2-3 with M's edge 2-3. Its parallel case still measures
                // from L's point 0, against half of edge 0-1.
                if (res.Hit)
                {
                    if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                        res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                    {
                        return IntersectionLocation.Between;
                    }
                    else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                    {
                        //check which is the middle of the parent L
                        double lhalf = L.TopViewEdgesIntersected[0].GetDistanceTo(L.TopViewEdgesIntersected[1]) / 2;
                        double lhalftopoint = L.TopViewEdgesIntersected[0].GetDistanceTo(interps);

                        if (lhalftopoint <= lhalf)
                            return IntersectionLocation.Beginning;

                        else if (lhalftopoint > lhalf)
                            return IntersectionLocation.End;
                    }
                }

                //check if the second segment's end crosses any of L's cut walls
                //____________L______________ _ _
                //                         _     _
                //      Segment cut line beg    t _ 
                //                              o
                //______________   egins here  _ __
                //             |TESTSEGMENT|
                //
                //
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);
                // This recomputes the same pair as the test above, so res is the same result at
                // this point.
                if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                {
                    return IntersectionLocation.Between;
                }

                //check if first opening is at the beginning edge of the parent L
                /*  |(O)IIIIIIIIIIL(O)|          */
                /*  |            _ ^  |
                 *  +         / _   |__|
                 *           |
                 *  
                 */
                if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                {
                    // The direction here is M's 2-to-3 edge, not 0-to-1.
                    Brivelin.CyMath.Vector2 opening = M.TopViewEdgesIntersected[3].SubtractNormalized(M.TopViewEdgesIntersected[2]);
                    Brivelin.CyMath.Vector2 lRange = res.IntersectionPoint.SubtractNormalized(M.TopViewEdgesIntersected[2]);

                    // The mapping is the opposite of pass 01. A matching direction gives
                    // Beginning, and any other gives End.
                    if (opening.NearEqual(lRange))
                    {
                        return IntersectionLocation.Beginning;
                    }
                    else
                    {
                        return IntersectionLocation.End;
                    }
                }

            }

            //04
            res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);

            // Pass 04 compares L's edge 2-3 with M's edge 2-3.
            if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange)
            {
                //so far, the two walls at the beginning cross inside L.
                //we need to check if they also intersect outside L
                Brivelin.CyMath.Vector2 interps = res.IntersectionPoint;
                // The follow-up test uses M's other edge, 0-1, against the same L edge 2-3.
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[2], L.TopViewEdgesIntersected[3], M.TopViewEdgesIntersected[0], M.TopViewEdgesIntersected[1]);

                if (res.Hit)
                {
                    if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                        res.Type == Geo2D.Intersection2.LineIntersectionType.ASegmentIntersectB)
                    {
                        return IntersectionLocation.Between;
                    }
                    else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                    {
                        //check which is the middle of the parent L
                        double lhalf = L.TopViewEdgesIntersected[2].GetDistanceTo(L.TopViewEdgesIntersected[3]) / 2;
                        // Distances here are measured from L's point 2, with the reversed mapping
                        // used in pass 02.
                        double lhalftopoint = L.TopViewEdgesIntersected[2].GetDistanceTo(interps);

                        if (lhalftopoint <= lhalf)
                            return IntersectionLocation.End;

                        else if (lhalftopoint > lhalf)
                            return IntersectionLocation.Beginning;

                    }
                }

                //check if the first segment's end crosses any of L's cut walls
                //_______________L___________ _ _ _ _ _
                //L's cut line begins at the bottom line
                //_______
                //        |TESTSEGMENT|
                //
                //
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[0], L.TopViewEdgesIntersected[1], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);
                // This test pairs L's edge 0-1 with M's edge 2-3. Its parallel case measures from
                // L's point 2, against half of edge 2-3.
                if (res.Hit)
                {
                    if (res.Type == Geo2D.Intersection2.LineIntersectionType.AIntersectBSegmentRange ||
                        res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                    {
                        return IntersectionLocation.Between;
                    }
                    else if (res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                    {
                        //check which is the middle of the parent L
                        double lhalf = L.TopViewEdgesIntersected[2].GetDistanceTo(L.TopViewEdgesIntersected[3]) / 2;
                        double lhalftopoint = L.TopViewEdgesIntersected[2].GetDistanceTo(interps);

                        if (lhalftopoint <= lhalf)
                            return IntersectionLocation.End;

                        else if (lhalftopoint > lhalf)
                            return IntersectionLocation.Beginning;
                    }
                }

                //check if the second segment's end crosses any of L's cut walls
                //____________L______________ _ _
                //                         _     _
                //      Segment cut line beg    t _ 
                //                              o
                //______________   egins here  _ __
                //             |TESTSEGMENT|
                //
                //
                res = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(L.TopViewEdgesIntersected[0], L.TopViewEdgesIntersected[1], M.TopViewEdgesIntersected[2], M.TopViewEdgesIntersected[3]);
                // Only BSegmentIntersectA returns Between here. A Parallel result goes on to the
                // direction test.
                if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.BSegmentIntersectA)
                {
                    return IntersectionLocation.Between;
                }

                //check if first opening is at the beginning edge of the parent L
                /*  |(O)IIIIIIIIIIL(O)|          */
                /*  |            _ ^  |
                 *  +         / _   |__|
                 *           |
                 *  
                 */
                if (res.Hit && res.Type == Geo2D.Intersection2.LineIntersectionType.Parallel)
                {
                    // The direction here is M's 2-to-3 edge, with the same mapping as pass 03.
                    Brivelin.CyMath.Vector2 opening = M.TopViewEdgesIntersected[3].SubtractNormalized(M.TopViewEdgesIntersected[2]);
                    Brivelin.CyMath.Vector2 lRange = res.IntersectionPoint.SubtractNormalized(M.TopViewEdgesIntersected[2]);

                    if (opening.NearEqual(lRange))
                    {
                        return IntersectionLocation.Beginning;
                    }
                    else
                    {
                        return IntersectionLocation.End;
                    }
                }


            }

            // When no pass returns, including when no edge pair crosses at all, the result
            // defaults to Between.
            return IntersectionLocation.Between;

        }
    }
}
