/*
 * Reshapes the top-view outlines of two walls where one end of each meets, using four corner
 * tests: any corner pairing coinciding, a corner of wall0 lying on wall1's end edge, both crossed
 * corners coinciding under Tolerance, or a single corner shared. Each method switches on which end
 * of each wall is at the junction. A Beginning end is tested through corners P1 and P4 and owns
 * the side at index P4; an End end uses P2 and P3 and the side at index P2. A passing branch may
 * empty end-side segments, builds side lines with CreateLine, adjusts them pairwise through
 * UpdateLine or PerpLineToIntersection, then returns true. When no test passes, neither wall is
 * touched and false is returned.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using static Brivelin.CyMath.Geo2D.Intersection2;

namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// Joins two wall ends when any one of four corner pairings coincides under NearEqual with
        /// no tolerance argument: the two crossed pairs and the two same-position pairs. A passing
        /// branch empties the joined end side of both walls, intersects one side line of wall0 with
        /// one side line of wall1, twice, and on each hit passes both segments and the point to
        /// UpdateLine. True only reports that the corner test passed; it is returned even when
        /// neither intersection hits.
        /// </summary>
        private static bool IntersectTouchingCorners(BaseWall wall0, IntersectionLocation wall0Loc, BaseWall wall1, IntersectionLocation wall1Loc)
        {
            // All four start null and each branch assigns only what it uses. The suffixes follow
            // the CreateLine index, not the joined end: line0s and line1s are always built from
            // index P1, line0e and line1e from index P3.
            WallSegment line0s = null, line0e = null, line1s = null, line1e = null;
            // Shared by both line pairs of a branch; the second IntersectionTwoLines call
            // overwrites the first result only after its Hit and point have been used.
            LineIntersectionResult intersection;

            // Outer switch picks wall0's joined end, inner switch wall1's, giving four branches.
            // An IntersectionLocation other than Beginning or End matches no case, falls out of
            // the switch and returns false.
            switch (wall0Loc)
            {
                case IntersectionLocation.Beginning:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // Any one of the four corner pairings is enough here, whether crossed
                            // or straight. This is looser than IntersectMatchingEnds, which needs
                            // both crossed pairs under the Tolerance tolerance.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4]))
                            {
                                // Both walls are at Beginning, so each loses its P4 side. When the
                                // two locations match, side lines pair crosswise, P1 of one wall
                                // with P3 of the other; when they differ, as in the next case, P1
                                // pairs with P1 and P3 with P3. Every branch of the first three
                                // methods follows this.
                                wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                // The CreateLine flag follows one rule across the whole file: true
                                // for the P1 line of a wall at Beginning and for the P3 line of a
                                // wall at End, false for that wall's other side line, and always
                                // true for the P2 and P4 end lines built in IntersectSharedCorner.
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                intersection = IntersectionTwoLines(line0s, line1e);
                                // The line created with flag false is always the first argument
                                // and the flag-true line the second, here and in every branch of
                                // this method, IntersectCornerOnEdge and IntersectMatchingEnds;
                                // line1e carries false here.
                                if (intersection.Hit)
                                    UpdateLine(line1e, line0s, intersection.IntersectionPoint);
                                // Second, independent pair: wall0's P3 line against wall1's P1
                                // line. Each pair has its own Hit check, so one pair can be
                                // updated while the other is left as CreateLine built it.
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                intersection = IntersectionTwoLines(line0e, line1s);
                                if (intersection.Hit)
                                    UpdateLine(line0e, line1s, intersection.IntersectionPoint);
                                // Reached whether or not either Hit was true, so a true result may
                                // come with both P4 sides emptied and no line updated.
                                return true;
                            }
                            // No pairing matched; nothing was cleared or created, and control
                            // leaves both switches for return false.
                            break;
                        case IntersectionLocation.End:
                            // wall1 meets at its End, so its P2 and P3 are compared with wall0's
                            // P1 and P4. The first two tests are the crossed pairs that
                            // IntersectMatchingEnds requires together; the last two are the
                            // same-position pairs. Any one suffices.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2]))
                            {
                                // wall0 at Beginning loses its P4 side, wall1 at End its P2 side.
                                // The locations differ, so the lines pair straight: P1 with P1,
                                // then P3 with P3.
                                wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                intersection = IntersectionTwoLines(line0s, line1s);
                                // wall1 is at End, so its P1 line carries flag false and goes
                                // first to UpdateLine, ahead of wall0's flag-true P1 line.
                                if (intersection.Hit)
                                    UpdateLine(line1s, line0s, intersection.IntersectionPoint);
                                // wall0's P3 line is flag false at Beginning and leads; wall1's P3
                                // line, true at End, follows.
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                intersection = IntersectionTwoLines(line0e, line1e);
                                if (intersection.Hit)
                                    UpdateLine(line0e, line1e, intersection.IntersectionPoint);
                                return true;
                            }
                            break;
                    }
                    break;
                // At End, wall0 is tested through P2 and P3 and loses its side at index P2. The
                // two inner branches mirror the Beginning ones with those substitutions.
                case IntersectionLocation.End:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // wall0's End corners P2 and P3 against wall1's Beginning corners P1
                            // and P4; crossed pairs P2-P1 and P3-P4 first, then P2-P4 and P3-P1.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1]))
                            {
                                wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                // wall0 at End gives its P1 line flag false and wall1 at Beginning
                                // gives its P1 line true, so line0s leads the first UpdateLine and
                                // line1e, flag false, leads the second.
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                intersection = IntersectionTwoLines(line0s, line1s);
                                if (intersection.Hit)
                                    UpdateLine(line0s, line1s, intersection.IntersectionPoint);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                intersection = IntersectionTwoLines(line0e, line1e);
                                if (intersection.Hit)
                                    UpdateLine(line1e, line0e, intersection.IntersectionPoint);
                                return true;
                            }
                            break;
                        case IntersectionLocation.End:
                            // Both at End: crossed pairs P2-P3 and P3-P2 first, then the
                            // same-position pairs P2-P2 and P3-P3.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2]) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3]))
                            {
                                wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                // Both P2 sides are emptied. The locations match, so the lines
                                // pair crosswise: wall0's P1 with wall1's P3, then wall0's P3 with
                                // wall1's P1.
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                intersection = IntersectionTwoLines(line0s, line1e);
                                if (intersection.Hit)
                                    UpdateLine(line0s, line1e, intersection.IntersectionPoint);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                intersection = IntersectionTwoLines(line0e, line1s);
                                if (intersection.Hit)
                                    UpdateLine(line1s, line0e, intersection.IntersectionPoint);
                                return true;
                            }
                            break;
                    }
                    break;
            }
            // Only reached when no case matched or the matched case's corner test failed; no
            // Clear, CreateLine or UpdateLine call has run on this path.
            return false;
        }

        /// <summary>
        /// Joins two wall ends when one of wall0's corners at its joined end lies on wall1's end
        /// edge, the segment between wall1's TopViewEdges corners at wall1's joined end: P1 to P4
        /// at Beginning, P2 to P3 at End. Only wall0's corners are tested, so swapping the two
        /// walls can change the outcome. Once a test passes, each branch runs exactly the clears,
        /// CreateLine calls, intersections and UpdateLine calls of the matching branch of
        /// IntersectTouchingCorners.
        /// </summary>
        private static bool IntersectCornerOnEdge(BaseWall wall0, IntersectionLocation wall0Loc, BaseWall wall1, IntersectionLocation wall1Loc)
        {
            WallSegment line0s = null, line0e = null, line1s = null, line1e = null;
            LineIntersectionResult intersection;

            switch (wall0Loc)
            {
                case IntersectionLocation.Beginning:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // The tested point comes from TopViewEdgesIntersected while the edge
                            // ends come from TopViewEdges, so two different corner arrays meet
                            // here. No tolerance argument is passed, unlike the OnLineSegment
                            // calls in IntersectSharedCorner, which pass Tolerance.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P1], wall1.TopViewEdges[(int)TopViewPolygon.P4], false) ||
                               wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P1], wall1.TopViewEdges[(int)TopViewPolygon.P4], false))
                            {
                                // From here the branch matches the Beginning-Beginning branch of
                                // IntersectTouchingCorners step for step: both P4 sides emptied,
                                // crosswise P1-P3 pairing, flag-false line first in each
                                // UpdateLine call.
                                wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                intersection = IntersectionTwoLines(line0s, line1e);
                                if (intersection.Hit)
                                    UpdateLine(line1e, line0s, intersection.IntersectionPoint);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                intersection = IntersectionTwoLines(line0e, line1s);
                                if (intersection.Hit)
                                    UpdateLine(line0e, line1s, intersection.IntersectionPoint);
                                return true;
                            }
                            break;
                        case IntersectionLocation.End:
                            // wall1 at End offers its P2-P3 edge; either of wall0's Beginning
                            // corners, P1 or P4, lying on it is enough.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P2], wall1.TopViewEdges[(int)TopViewPolygon.P3], false) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P2], wall1.TopViewEdges[(int)TopViewPolygon.P3], false))
                            {
                                // Same body as the Beginning-End branch of
                                // IntersectTouchingCorners: wall0's P4 and wall1's P2 sides
                                // emptied, then straight pairing P1-P1 and P3-P3.
                                wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                intersection = IntersectionTwoLines(line0s, line1s);
                                if (intersection.Hit)
                                    UpdateLine(line1s, line0s, intersection.IntersectionPoint);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                intersection = IntersectionTwoLines(line0e, line1e);
                                if (intersection.Hit)
                                    UpdateLine(line0e, line1e, intersection.IntersectionPoint);
                                return true;
                            }
                            break;
                    }
                    break;
                case IntersectionLocation.End:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // wall0 at End tests its P2 and P3 against wall1's Beginning edge from
                            // P1 to P4.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P1], wall1.TopViewEdges[(int)TopViewPolygon.P4], false) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P1], wall1.TopViewEdges[(int)TopViewPolygon.P4], false))
                            {
                                // Same body as the End-Beginning branch of
                                // IntersectTouchingCorners: wall0's P2 and wall1's P4 sides
                                // emptied, straight pairing, line0s then line1e leading the
                                // UpdateLine calls.
                                wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                intersection = IntersectionTwoLines(line0s, line1s);
                                if (intersection.Hit)
                                    UpdateLine(line0s, line1s, intersection.IntersectionPoint);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                intersection = IntersectionTwoLines(line0e, line1e);
                                if (intersection.Hit)
                                    UpdateLine(line1e, line0e, intersection.IntersectionPoint);
                                return true;
                            }
                            break;
                        case IntersectionLocation.End:
                            // Both at End: wall0's P2 or P3 must lie on wall1's P2-P3 edge.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P2], wall1.TopViewEdges[(int)TopViewPolygon.P3], false) ||
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].OnLineSegment(wall1.TopViewEdges[(int)TopViewPolygon.P2], wall1.TopViewEdges[(int)TopViewPolygon.P3], false))
                            {
                                // Same body as the End-End branch of IntersectTouchingCorners:
                                // both P2 sides emptied, crosswise pairing.
                                wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                intersection = IntersectionTwoLines(line0s, line1e);
                                if (intersection.Hit)
                                    UpdateLine(line0s, line1e, intersection.IntersectionPoint);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                intersection = IntersectionTwoLines(line0e, line1s);
                                if (intersection.Hit)
                                    UpdateLine(line1s, line0e, intersection.IntersectionPoint);
                                return true;
                            }
                            break;
                    }
                    break;
            }

            // No corner of wall0 was found on wall1's edge; both walls are unchanged.
            return false;
        }

        /// <summary>
        /// Joins two walls whose end outlines coincide, with both corners matching crosswise under
        /// the Tolerance tolerance. The side lines are then extended with PerpLineToIntersection instead
        /// of a plain line intersection.
        /// </summary>
        private static bool IntersectMatchingEnds(BaseWall wall0, IntersectionLocation wall0Loc, BaseWall wall1, IntersectionLocation wall1Loc)
        {
            // No LineIntersectionResult is needed here, since PerpLineToIntersection receives the
            // two segments directly with no Hit check in front of it. The true result depends only
            // on the corner test, not on what either call reports.
            WallSegment line0s = null, line0e = null, line1s = null, line1e = null;

            // Same four-branch dispatch as the two methods above; any other location value returns
            // false.
            switch (wall0Loc)
            {
                case IntersectionLocation.Beginning:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // Both crossed pairs must match within Tolerance. Example: wall0 P1 at
                            // (0,0) and P4 at (0,200), wall1 P4 at (0,0) and P1 at (0,200): both
                            // tests compare identical points and pass. Had wall1 P1 been (0,0) and
                            // P4 (0,200), only same-position pairs coincide, this test fails,
                            // while IntersectTouchingCorners's P1-P1 test would compare identical
                            // points.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], Tolerance) &&
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], Tolerance))
                            {
                                // Clears and line choices are identical to the Beginning-Beginning
                                // branch of IntersectTouchingCorners; only the joining call
                                // differs.
                                wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                // Argument order matches the UpdateLine calls of the other
                                // methods: the flag-false line, here wall1's P3 line, goes first.
                                bool bResult1 = PerpLineToIntersection(line1e, line0s);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                // Second pair, wall0's P3 line first against wall1's P1 line; runs
                                // whatever the first call returned.
                                bool bResult2 = PerpLineToIntersection(line0e, line1s);
                                return true;
                            }
                            break;
                        case IntersectionLocation.End:
                            // wall1 at End: wall0's P1 must match wall1's P2 and wall0's P4 must
                            // match wall1's P3, both within Tolerance.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], Tolerance) &&
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], Tolerance))
                            {
                                // wall0's P4 and wall1's P2 sides are emptied; the locations
                                // differ, so pairing is straight, P1-P1 then P3-P3, flag-false
                                // line first each time.
                                wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                bool bResult1 = PerpLineToIntersection(line1s, line0s);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                bool bResult2 = PerpLineToIntersection(line0e, line1e);
                                return true;
                            }
                            break;
                    }
                    break;
                case IntersectionLocation.End:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // wall0 at End, wall1 at Beginning: P2 must match P1 and P3 must match
                            // P4, both within Tolerance.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], Tolerance) &&
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], Tolerance))
                            {
                                // wall0's P2 and wall1's P4 sides are emptied; line0s and then
                                // line1e, each flag false, lead their PerpLineToIntersection
                                // calls.
                                wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                bool bResult1 = PerpLineToIntersection(line0s, line1s);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                bool bResult2 = PerpLineToIntersection(line1e, line0e);

                                return true;
                            }
                            break;
                        case IntersectionLocation.End:
                            // Both at End: P2 must match P3 and P3 must match P2 within Tolerance.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], Tolerance) &&
                                wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], Tolerance))
                            {
                                // Both P2 sides are emptied; crosswise pairing wall0 P1 with wall1
                                // P3, then wall1 P1 with wall0 P3.
                                wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                bool bResult1 = PerpLineToIntersection(line0s, line1e);
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                bool bResult2 = PerpLineToIntersection(line1s, line0e);
                                return true;
                            }
                            break;
                    }
                    break;
            }

            // The crossed pairs did not both match; nothing was changed.
            return false;
        }

        /// <summary>
        /// Handles walls that share only one corner. Each branch first finds which corner pair
        /// coincides under Tolerance. Where needed it then uses OnLineSegment to decide which wall's end
        /// face is hidden and clears only that one. Returns false when no branch returns.
        /// </summary>
        private static bool IntersectSharedCorner(BaseWall wall0, IntersectionLocation wall0Loc, BaseWall wall1, IntersectionLocation wall1Loc)
        {
            // line0s, line0e, line1s and line1e are the P1 and P3 side lines as elsewhere. top and
            // bottom hold wall1's lines from indexes P4 and P2, left and right wall0's lines from
            // indexes P4 and P2; all four end lines are built with flag true.
            WallSegment left = null, right = null, line0s = null, line0e = null, line1s = null, line1e = null, bottom = null, top = null;

            // Each location pair climbs the same ladder: first the two pairings
            // IntersectMatchingEnds does not use, which join without emptying any side; then its
            // two crossed pairs one at a time, each needing an OnLineSegment test to choose which
            // single wall's end side to empty.
            switch (wall0Loc)
            {
                case IntersectionLocation.Beginning:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // First rung for Beginning-Beginning: wall0 P1 coincides with wall1
                            // P1. No side is emptied; only the two UpdateLine calls run.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], Tolerance))
                            {
                                // intersect left sides
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                // wall1's P4 line goes first with wall0's P1 line, then wall0's P4
                                // line goes first with wall1's P1 line.
                                top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                // UpdateLine never receives a computed intersection in this
                                // method. The point is always an endpoint of a segment just
                                // created, either the first argument's p2 or the second argument's
                                // p1, so there is no IntersectionTwoLines call and no Hit check.
                                bool bResult1 = UpdateLine(top, line0s, top.p2);
                                // intersect right sides
                                left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                bool bResult2 = UpdateLine(left, line1s, left.p2);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], Tolerance))
                            {
                                // intersect left sides
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                // P4 coincides with P4 after the P1 test failed: wall0's P3 line
                                // leads against wall1's P4 line, then wall1's P3 line against
                                // wall0's P4 line, each at the leading side line's p2.
                                top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                bool bResult3 = UpdateLine(line0e, top, line0e.p2);
                                // intersect right sides
                                left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                bool bResult4 = UpdateLine(line1e, left, line1e.p2);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], Tolerance))
                            {
                                // Crossed pair wall0 P1 = wall1 P4. wall0's unshared corner P4 is
                                // tested first on wall1's end edge from P1 to P4, so when both
                                // unshared corners qualify, wall0's side is the one emptied.
                                // Example: shared corner (0,0), wall1 P1 at (0,300), wall0 P4 at
                                // (0,200): OnLineSegment is asked whether (0,200) lies on the
                                // segment from (0,300) to (0,0).
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();

                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                    // wall1's P3 line leads against wall0's P1 line at its own p2;
                                    // then wall0's P3 line leads against wall1's P4 line, the end
                                    // line of the wall whose side stays.
                                    bool bResult5 = UpdateLine(line1e, line0s, line1e.p2);


                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                    top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                    bool bResult6 = UpdateLine(line0e, top, line0e.p2);
                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared corner P1 lying on wall0's P1-P4
                                    // edge empties wall1's P4 side instead. If neither corner lies
                                    // on the other's edge, nothing changes and control reaches the
                                    // next if rather than returning.
                                    wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                    bool bResult5 = UpdateLine(line1e, line0s, line1e.p2);
                                    // intersect right sides
                                    left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                    // Here the point is line1s.p1, the second argument's p1, and
                                    // wall0's P4 line leads against wall1's P1 line.
                                    bool bResult6 = UpdateLine(left, line1s, line1s.p1);
                                    return true;
                                }
                            }
                            // A plain if, not else-if: it runs after a P1-P4 match whose two
                            // OnLineSegment tests failed, as well as when every earlier test
                            // failed. It tries the other crossed pair, wall0 P4 = wall1 P1.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], Tolerance))
                            {
                                // wall0's unshared corner P1 on wall1's P1-P4 edge empties wall0's
                                // P4 side; the P3 and P1 roles swap relative to the P1-P4 rung
                                // above.
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();

                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                    bool bResult5 = UpdateLine(line0e, line1s, line0e.p2);

                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                    top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                    // Passes line0s.p1, the second argument's p1, with wall1's P4
                                    // line leading.
                                    bool bReuslt6 = UpdateLine(top, line0s, line0s.p1);

                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared corner P4 on wall0's P1-P4 edge
                                    // empties wall1's P4 side.
                                    wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();

                                    // intersect left sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                    bool bResult5 = UpdateLine(line0e, line1s, line0e.p2);

                                    // intersect right sides
                                    left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                    // wall1's P3 line leads against wall0's P4 line, at its own
                                    // p2.
                                    bool bResult6 = UpdateLine(line1e, left, line1e.p2);
                                    return true;
                                }
                            }
                            // All tests failed, or a crossed match lacked an unshared corner on
                            // the other edge; falls through to return false with both walls
                            // untouched.
                            break;
                        case IntersectionLocation.End:
                            // Beginning-End: pairings outside IntersectMatchingEnds are P1-P3 and
                            // P4-P2, tried first without emptying a side; its crossed pairs P1-P2
                            // and P4-P3 follow. wall1's end line here is bottom, index P2.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], Tolerance))
                            {
                                // intersect left sides
                                left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                // wall0's P4 line leads against wall1's P3 line at its own p2,
                                // then wall1's P2 line against wall0's P1 line at its own p2.
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                bool bResult1 = UpdateLine(left, line1e, left.p2);
                                // intersect right sides
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                bool bResult2 = UpdateLine(bottom, line0s, bottom.p2);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], Tolerance))
                            {
                                // intersect left sides
                                left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                // P4-P2 match: wall1's P1 line leads against wall0's P4 line, then
                                // wall0's P3 line against wall1's P2 line, each at the leader's
                                // p2.
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                bool bResult3 = UpdateLine(line1s, left, line1s.p2);
                                // intersect right sides
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                bool bResult4 = UpdateLine(line0e, bottom, line0e.p2);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], Tolerance))
                            {
                                // Crossed pair P1-P2: wall0's unshared corner P4 on wall1's P2-P3
                                // edge empties wall0's P4 side.
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                    bool bResult5 = UpdateLine(line1s, line0s, line1s.p2);
                                    // intersect right sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                    bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                    bool bResult6 = UpdateLine(line0e, bottom, line0e.p2);
                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared corner P3 on wall0's P1-P4 edge
                                    // empties wall1's P2 side, the side of its End.
                                    wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                    bool bResult5 = UpdateLine(line1s, line0s, line1s.p2);
                                    // intersect right sides
                                    left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                    // line1e.p1, the second argument's p1, with wall0's P4 line
                                    // leading.
                                    bool bResult6 = UpdateLine(left, line1e, line1e.p1);
                                    return true;
                                }
                            }
                            // Also reached after a P1-P2 match without an on-edge corner. Crossed
                            // pair P4-P3, wall0's unshared P1 tested first.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], Tolerance))
                            {
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    // wall0's P1 on wall1's P2-P3 edge empties wall0's P4 side;
                                    // then wall0's P3 line leads against wall1's P3 line, and
                                    // wall1's P2 line against wall0's P1 line at that line's p1.
                                    wall0.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                    // intersect left sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                    bool bResult5 = UpdateLine(line0e, line1e, line0e.p2);
                                    // intersect right sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, true);
                                    bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                    bool bResult6 = UpdateLine(bottom, line0s, line0s.p1);
                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared P2 on wall0's P1-P4 edge empties
                                    // wall1's P2 side; the second call uses wall0's P4 line
                                    // instead of wall1's P2 line.
                                    wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, false);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                    bool bResult5 = UpdateLine(line0e, line1e, line0e.p2);
                                    // intersect right sides
                                    left = CreateLine(wall0, (int)TopViewPolygon.P4, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                    bool bResult6 = UpdateLine(line1s, left, line1s.p2);
                                    return true;
                                }
                            }
                            // Nothing matched for Beginning-End; no wall was changed.
                            break;
                    }
                    break;
                // wall0 at End: every test uses its corners P2 and P3, its end edge P2-P3 and its
                // side at index P2; its end line comes from index P2 and is named right.
                case IntersectionLocation.End:
                    switch (wall1Loc)
                    {
                        case IntersectionLocation.Beginning:
                            // End-Beginning: pairings P2-P4 and P3-P1 first without emptying a
                            // side; crossed pairs P2-P1 and P3-P4 follow.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], Tolerance))
                            {
                                // intersect left sides
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                // wall0's P1 line leads against wall1's P4 line, then wall1's P3
                                // line against wall0's P2 line, each at the leader's p2.
                                bool bResult1 = UpdateLine(line0s, top, line0s.p2);
                                // intersect right sides
                                right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                bool bResult2 = UpdateLine(line1e, right, line1e.p2);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], Tolerance))
                            {
                                // intersect left sides
                                right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                // P3-P1 match: both calls pass the second argument's p1, wall1's
                                // P1 line and then wall0's P3 line, with the end lines leading.
                                bool bResult3 = UpdateLine(right, line1s, line1s.p1);
                                // intersect right sides
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                bool bResult4 = UpdateLine(top, line0e, line0e.p1);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], Tolerance))
                            {
                                // Crossed P2-P1: wall0's unshared P3 on wall1's P1-P4 edge empties
                                // wall0's P2 side.
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                    bool bResult5 = UpdateLine(line0s, line1s, line0s.p2);
                                    // intersect right sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                    top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                    bool bResult6 = UpdateLine(top, line0e, line0e.p1);
                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared P4 on wall0's P2-P3 edge empties
                                    // wall1's P4 side.
                                    wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                    bool bResult5 = UpdateLine(line0s, line1s, line0s.p2);
                                    // intersect right sides
                                    right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                    bool bResult6 = UpdateLine(line1e, right, line1e.p2);
                                    return true;
                                }
                            }
                            // Also reached after a P2-P1 match without an on-edge corner. Crossed
                            // P3-P4, wall0's unshared P2 tested first.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], Tolerance))
                            {
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P4], false, Tolerance))
                                {
                                    // wall0's P2 side is emptied; wall0's P1 line leads against
                                    // wall1's P4 line, wall1's P3 line against wall0's P3 line.
                                    wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                    top = CreateLine(wall1, (int)TopViewPolygon.P4, true);
                                    bool bResult5 = UpdateLine(line0s, top, line0s.p2);
                                    // intersect right sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                    bool bResult6 = UpdateLine(line1e, line0e, line1e.p2);
                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P1].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared P1 on wall0's P2-P3 edge empties
                                    // wall1's P4 side.
                                    wall1.WallSides[(int)TopViewPolygon.P4].Segments.Clear();
                                    // intersect left sides
                                    right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, true);
                                    bool bResult5 = UpdateLine(right, line1s, line1s.p1);
                                    // intersect right sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, false);
                                    bool bResult6 = UpdateLine(line1e, line0e, line1e.p2);
                                    return true;
                                }
                            }
                            // Nothing matched for End-Beginning.
                            break;
                        case IntersectionLocation.End:
                            // End-End: same-position pairs P2-P2 and P3-P3 first without emptying
                            // a side; both walls' end lines come from index P2, bottom for wall1
                            // and right for wall0.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], Tolerance))
                            {
                                // intersect left sides
                                line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                bool bResult1 = UpdateLine(line0s, bottom, line0s.p2);
                                // intersect right sides
                                right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                bool bResult2 = UpdateLine(line1s, right, line1s.p2);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], Tolerance))
                            {
                                // intersect left sides
                                right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                // P3-P3 match: each call passes the first argument's p2, wall0's
                                // P2 line and then wall1's P2 line leading.
                                bool bResult3 = UpdateLine(right, line1e, right.p2);
                                // intersect right sides
                                line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                bool bResult4 = UpdateLine(bottom, line0e, bottom.p2);
                                return true;
                            }
                            else if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], Tolerance))
                            {
                                // Crossed P2-P3: wall0's unshared P3 on wall1's P2-P3 edge empties
                                // wall0's P2 side.
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                    bool bResult5 = UpdateLine(line0s, line1e, line0s.p2);
                                    // intersect right sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                    bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                    // Passes line0e.p1, the second argument's p1.
                                    bool bResult6 = UpdateLine(bottom, line0e, line0e.p1);
                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared P2 on wall0's P2-P3 edge empties
                                    // wall1's P2 side.
                                    wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                    bool bResult5 = UpdateLine(line0s, line1e, line0s.p2);
                                    // intersect right sides
                                    right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                    bool bResult6 = UpdateLine(line1s, right, line1s.p2);
                                    return true;
                                }
                            }
                            // Also reached after a P2-P3 match without an on-edge corner. Crossed
                            // P3-P2, wall0's unshared P2 tested first.
                            if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3].NearEqual(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], Tolerance))
                            {
                                if (wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2].OnLineSegment(wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    // wall0's P2 side is emptied; wall0's P1 line leads against
                                    // wall1's P2 line, wall1's P1 line against wall0's P3 line.
                                    wall0.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    line0s = CreateLine(wall0, (int)TopViewPolygon.P1, false);
                                    bottom = CreateLine(wall1, (int)TopViewPolygon.P2, true);
                                    bool bResult5 = UpdateLine(line0s, bottom, line0s.p2);
                                    // intersect right sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                    bool bResult6 = UpdateLine(line1s, line0e, line1s.p2);
                                    return true;
                                }
                                else if (wall1.TopViewEdgesIntersected[(int)TopViewPolygon.P3].OnLineSegment(wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P2], wall0.TopViewEdgesIntersected[(int)TopViewPolygon.P3], false, Tolerance))
                                {
                                    // Otherwise wall1's unshared P3 on wall0's P2-P3 edge empties
                                    // wall1's P2 side.
                                    wall1.WallSides[(int)TopViewPolygon.P2].Segments.Clear();
                                    // intersect left sides
                                    right = CreateLine(wall0, (int)TopViewPolygon.P2, true);
                                    line1e = CreateLine(wall1, (int)TopViewPolygon.P3, true);
                                    // line1e.p1, the second argument's p1, with wall0's P2 line
                                    // leading.
                                    bool bResult5 = UpdateLine(right, line1e, line1e.p1);
                                    // intersect right sides
                                    line0e = CreateLine(wall0, (int)TopViewPolygon.P3, true);
                                    line1s = CreateLine(wall1, (int)TopViewPolygon.P1, false);
                                    bool bResult6 = UpdateLine(line1s, line0e, line1s.p2);
                                    return true;
                                }
                            }
                            break;
                    }
                    break;
            }
            // Every path reaching here skipped all Clear, CreateLine and UpdateLine calls, so both
            // walls are as they came in.
            return false;
        }

    }
}
