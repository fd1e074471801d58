/*
 * Decides whether the end of wall sits in a corner shared by firstWall and secondWall and, when it
 * does, reshapes the segments of all three walls at that corner. The three-wall HasIntersected
 * first uses the two-wall overload to find where each pair meets. It then requires both other
 * walls to touch the loose end of wall with corners from the ends they meet it at. Next it looks
 * for a corner of firstWall that nearly equals a corner of secondWall and lies on one of the end
 * edges of wall. On the first match it intersects the side 0 and side 2 segments of wall with one
 * side segment from each other wall, moves endpoints onto those points, hands the joined pairs to
 * the segment overload and clears the end side of wall. All three walls need at least four
 * TopViewEdgesIntersected corners and the WallSides indexed below.
 */
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// Returns true only after a shared-corner reshape has been applied, and false otherwise.
        /// Every path that returns false does so before any segment or side has been modified. At
        /// most one reshape branch runs, because each branch ends in return true.
        /// </summary>
        private static bool HasIntersected(BaseWall wall, BaseWall firstWall, BaseWall secondWall)
        {
            // Only the nested switch below can set this. Any location pair the switch does not
            // test leaves it false.
            bool intersected = false;
            // Holds the edge across whichever end of wall meets firstWall. It stays null until the
            // location check below picks an end.
            Brivelin.CyMath.Geo2D.Line2 looseEnd = null;
            // The end of wall is chosen only from how wall meets firstWall, as reported by the
            // two-wall overload. secondWall plays no part in this choice.
            IntersectionLocation wallLocation = HasIntersected(wall, firstWall);
            // Between means firstWall meets wall along its length rather than at an end, so no end
            // of wall is left to form a shared corner.
            if (wallLocation == IntersectionLocation.Between) { return false; }
            if (wallLocation == IntersectionLocation.Beginning)
            {
                // Corners 0 and 3 span the Beginning end. The same pairing is used for the other
                // walls in the switch below: a wall met at its Beginning is tested with corners 0
                // and 3. The loose end is built from TopViewEdges, while the later tests use
                // TopViewEdgesIntersected.
                looseEnd = new Brivelin.CyMath.Geo2D.Line2(wall.TopViewEdges[0], wall.TopViewEdges[3]);
            }
            if (wallLocation == IntersectionLocation.End)
            {
                // Corners 1 and 2 span the End end, so a wall met at its End is tested with
                // corners 1 and 2.
                looseEnd = new Brivelin.CyMath.Geo2D.Line2(wall.TopViewEdges[1], wall.TopViewEdges[2]);
            }
            // Both locations are seen from the other wall's side. Each one decides which corner
            // pair of that wall must lie on looseEnd.
            IntersectionLocation firstLocation = HasIntersected(firstWall, wall);
            IntersectionLocation secondLocation = HasIntersected(secondWall, wall);
            // The outer switch tests firstWall and the inner switch tests secondWall. A location
            // other than Beginning or End for either wall skips every test.
            switch (firstLocation)
            {
                case IntersectionLocation.Beginning:
                    switch (secondLocation)
                    {
                        case IntersectionLocation.Beginning:
                            // Both walls meet wall at their Beginning, so each must have corner 0
                            // or corner 3 on looseEnd. One corner per wall is enough, but both
                            // walls must pass.
                            if (firstWall.TopViewEdgesIntersected[0].OnLineSegment(looseEnd.p1, looseEnd.p2, false) ||
                                firstWall.TopViewEdgesIntersected[3].OnLineSegment(looseEnd.p1, looseEnd.p2, false))
                            {
                                if (secondWall.TopViewEdgesIntersected[0].OnLineSegment(looseEnd.p1, looseEnd.p2, false) ||
                                    secondWall.TopViewEdgesIntersected[3].OnLineSegment(looseEnd.p1, looseEnd.p2, false))
                                {
                                    intersected = true;
                                }
                            }
                            break;
                        // firstWall at its Beginning with secondWall at its End runs no test.
                        // intersected stays false, and the method returns false at the gate below.
                        case IntersectionLocation.End:
                            break;
                    }
                    break;
                case IntersectionLocation.End:
                    switch (secondLocation)
                    {
                        case IntersectionLocation.Beginning:
                            // In this branch firstWall is tested with corners 1 and 2 and
                            // secondWall with corners 0 and 3.
                            if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(looseEnd.p1, looseEnd.p2, false) ||
                                firstWall.TopViewEdgesIntersected[2].OnLineSegment(looseEnd.p1, looseEnd.p2, false))
                            {
                                if (secondWall.TopViewEdgesIntersected[0].OnLineSegment(looseEnd.p1, looseEnd.p2, false) ||
                                    secondWall.TopViewEdgesIntersected[3].OnLineSegment(looseEnd.p1, looseEnd.p2, false))
                                {
                                    intersected = true;
                                }
                            }
                            break;
                        case IntersectionLocation.End:
                            // Both walls meet wall at their End, so each is tested with corners 1
                            // and 2.
                            if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(looseEnd.p1, looseEnd.p2, false) ||
                                firstWall.TopViewEdgesIntersected[2].OnLineSegment(looseEnd.p1, looseEnd.p2, false))
                            {
                                if (secondWall.TopViewEdgesIntersected[1].OnLineSegment(looseEnd.p1, looseEnd.p2, false) ||
                                    secondWall.TopViewEdgesIntersected[2].OnLineSegment(looseEnd.p1, looseEnd.p2, false))
                                {
                                    intersected = true;
                                }
                            }
                            break;
                    }
                    break;
            }
            // The corner searches below run only after both other walls have been found touching
            // the loose end of wall.
            if (!intersected) { return false; }
            // Eight corner pairs follow, each tested twice. The first test is against the edge of
            // wall joining corners 3 and 0, and the second against the edge joining corners 1 and
            // 2. Corner 2 of firstWall is paired with corner 3 or 1 of secondWall, corner 0 with 3
            // or 1, corner 1 with 0 or 2, and corner 3 with 0 or 2. Pairs such as 0 with 0 or 1
            // with 3 are never tested and end at the final return false.
            if (firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[3]))
            {
                // The shared corner must lie on the edge of wall joining its corners 3 and 0.
                // These are the same corner indices that mark the Beginning end above.
                if (firstWall.TopViewEdgesIntersected[2].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    // In every 3–0 branch, side 0 of wall is fetched with true and side 2 with
                    // false. Across all branches, a segment fetched with true has its p1 replaced
                    // and one fetched with false has its p2 replaced, so the flag and the endpoint
                    // moved must change together.
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    // The side of the other walls follows from the corner index: corners 0 and 1
                    // take side 0, and corners 2 and 3 take side 2. Here corner 2 of firstWall
                    // gives side 2, and corner 3 of secondWall also gives side 2.
                    var firstSegment = GetWallSegment(firstWall, 2, true);
                    var secondSegment = GetWallSegment(secondWall, 2, false);
                    // Each intersection joins one segment whose p1 moves with one whose p2 moves.
                    // Here wallFront (p1) meets secondSegment (p2), and wallBack (p2) meets
                    // firstSegment (p1).
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    // Each intersection point is copied into both segments it joins, so both end
                    // at the same coordinates.
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    // In every branch, the segment whose p2 was replaced is passed first and the
                    // segment whose p1 was replaced is passed second.
                    HasIntersected(secondSegment, wallFront);
                    HasIntersected(wallBack, firstSegment);
                    // The corner lies on the 3–0 edge, so the segments of side 3 of wall are
                    // cleared. In the 1–2 branches, side 1 is cleared instead.
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // This runs only when the same corners matched but their shared point was not on the
            // 3–0 edge. It now tests the edge of wall joining corners 1 and 2.
            if (firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[3]))
            {
                if (firstWall.TopViewEdgesIntersected[2].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    // On the 1–2 edge the flags for wall swap. Side 0 is fetched with false and
                    // side 2 with true, so wallFront.p2 and wallBack.p1 are the endpoints that
                    // move.
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 2, true);
                    var secondSegment = GetWallSegment(secondWall, 2, false);
                    // The pairing flips with the edge. wallFront now meets firstSegment, whose p1
                    // moves, and wallBack meets secondSegment, whose p2 moves.
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(wallFront, firstSegment);
                    HasIntersected(secondSegment, wallBack);
                    // The corner lies on the 1–2 edge, so the side 1 segments of wall are cleared.
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Corner 2 of firstWall against corner 1 of secondWall. Corner 1 lies on side 0, so
            // secondSegment comes from side 0 rather than side 2.
            if (firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[1]))
            {
                if (firstWall.TopViewEdgesIntersected[2].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    var firstSegment = GetWallSegment(firstWall, 2, true);
                    // Side 0 of secondWall is fetched with false, so its p2 takes the front
                    // intersection below.
                    var secondSegment = GetWallSegment(secondWall, 0, false);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(secondSegment, wallFront);
                    HasIntersected(wallBack, firstSegment);
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // Same corner pair, tested against the 1–2 edge. The pairing of wall segments swaps as
            // it does in the corner 2 and corner 3 branch above.
            if (firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[1]))
            {
                if (firstWall.TopViewEdgesIntersected[2].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 2, true);
                    var secondSegment = GetWallSegment(secondWall, 0, false);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(wallFront, firstSegment);
                    HasIntersected(secondSegment, wallBack);
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Corner 0 of firstWall against corner 3 of secondWall. Corner 0 lies on side 0, so
            // firstSegment is side 0 fetched with true, and its p1 moves.
            if (firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[3]))
            {
                if (firstWall.TopViewEdgesIntersected[0].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    var firstSegment = GetWallSegment(firstWall, 0, true);
                    var secondSegment = GetWallSegment(secondWall, 2, false);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    // wallBack still meets firstSegment here. The pairing depends on the flag, not
                    // on the side index: a false-flag segment pairs with wallFront on this edge.
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(secondSegment, wallFront);
                    HasIntersected(wallBack, firstSegment);
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // Corner 0 of firstWall and corner 3 of secondWall again, now on the 1–2 edge.
            // wallFront pairs with firstSegment, whose flag is true.
            if (firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[3]))
            {
                if (firstWall.TopViewEdgesIntersected[0].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 0, true);
                    var secondSegment = GetWallSegment(secondWall, 2, false);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(wallFront, firstSegment);
                    HasIntersected(secondSegment, wallBack);
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Corner 0 of firstWall against corner 1 of secondWall. Both corners lie on side 0, so
            // two different side-0 segments are trimmed, one at p1 and one at p2.
            if (firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[1]))
            {
                if (firstWall.TopViewEdgesIntersected[0].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    var firstSegment = GetWallSegment(firstWall, 0, true);
                    var secondSegment = GetWallSegment(secondWall, 0, false);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(secondSegment, wallFront);
                    HasIntersected(wallBack, firstSegment);
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // Corners 0 and 1 on the 1–2 edge. The structure matches the 0 and 3 branch, with
            // secondSegment taken from side 0.
            if (firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[1]))
            {
                if (firstWall.TopViewEdgesIntersected[0].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 0, true);
                    var secondSegment = GetWallSegment(secondWall, 0, false);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(wallFront, firstSegment);
                    HasIntersected(secondSegment, wallBack);
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Corner 1 of firstWall against corner 0 of secondWall. For example, firstSegment is
            // side 0 with false, so its p2 moves and it pairs with wallFront on this 3–0 edge.
            // secondSegment is side 0 with true and pairs with wallBack.
            if (firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[0]))
            {
                if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    var firstSegment = GetWallSegment(firstWall, 0, false);
                    var secondSegment = GetWallSegment(secondWall, 0, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    // firstSegment had its p2 replaced, so it is passed first here, ahead of
                    // wallFront.
                    HasIntersected(firstSegment, wallFront);
                    HasIntersected(wallBack, secondSegment);
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // The same corners on the 1–2 edge. wallFront now needs a true-flag partner, so it
            // meets secondSegment, and wallBack meets firstSegment.
            if (firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[0]))
            {
                if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 0, false);
                    var secondSegment = GetWallSegment(secondWall, 0, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    // wallFront had its p2 moved and secondSegment its p1, which sets the argument
                    // order. The second call passes firstSegment first for the same reason.
                    HasIntersected(wallFront, secondSegment);
                    HasIntersected(firstSegment, wallBack);
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Corner 1 of firstWall against corner 2 of secondWall. Corner 2 lies on side 2, so
            // secondSegment is side 2 fetched with true, and its p1 moves.
            if (firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[2]))
            {
                if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    var firstSegment = GetWallSegment(firstWall, 0, false);
                    var secondSegment = GetWallSegment(secondWall, 2, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(firstSegment, wallFront);
                    HasIntersected(wallBack, secondSegment);
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // Corners 1 and 2 on the 1–2 edge. The pairing swaps as in the 1 and 0 branch above.
            if (firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[2]))
            {
                if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 0, false);
                    var secondSegment = GetWallSegment(secondWall, 2, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(wallFront, secondSegment);
                    HasIntersected(firstSegment, wallBack);
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Corner 3 of firstWall against corner 0 of secondWall. Corner 3 lies on side 2, so
            // firstSegment is side 2 with false and meets wallFront on the 3–0 edge.
            if (firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[0]))
            {
                if (firstWall.TopViewEdgesIntersected[3].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    var firstSegment = GetWallSegment(firstWall, 2, false);
                    var secondSegment = GetWallSegment(secondWall, 0, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(firstSegment, wallFront);
                    HasIntersected(wallBack, secondSegment);
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // Corners 3 and 0 on the 1–2 edge. wallFront meets the true-flag secondSegment, and
            // wallBack meets firstSegment.
            if (firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[0]))
            {
                if (firstWall.TopViewEdgesIntersected[3].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 2, false);
                    var secondSegment = GetWallSegment(secondWall, 0, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(wallFront, secondSegment);
                    HasIntersected(firstSegment, wallBack);
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Corner 3 of firstWall against corner 2 of secondWall. Both corners lie on side 2, so
            // each wall's side 2 segment is trimmed, firstSegment at p2 and secondSegment at p1.
            if (firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[2]))
            {
                if (firstWall.TopViewEdgesIntersected[3].OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                {
                    var wallFront = GetWallSegment(wall, 0, true);
                    var wallBack = GetWallSegment(wall, 2, false);
                    var firstSegment = GetWallSegment(firstWall, 2, false);
                    var secondSegment = GetWallSegment(secondWall, 2, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, firstSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, secondSegment);
                    wallFront.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(firstSegment, wallFront);
                    HasIntersected(wallBack, secondSegment);
                    wall.WallSides[3].Segments.Clear();
                    return true;
                }
            }
            // The last pair, tested on the 1–2 edge. Failing here leaves every wall as it was.
            if (firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[2]))
            {
                if (firstWall.TopViewEdgesIntersected[3].OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                {
                    var wallFront = GetWallSegment(wall, 0, false);
                    var wallBack = GetWallSegment(wall, 2, true);
                    var firstSegment = GetWallSegment(firstWall, 2, false);
                    var secondSegment = GetWallSegment(secondWall, 2, true);
                    var frontIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallFront, secondSegment);
                    var backIntersection = Brivelin.CyMath.Geo2D.Intersection2.IntersectionTwoLines(wallBack, firstSegment);
                    wallFront.p2.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    secondSegment.p1.CopyValuesFrom(frontIntersection.IntersectionPoint);
                    wallBack.p1.CopyValuesFrom(backIntersection.IntersectionPoint);
                    firstSegment.p2.CopyValuesFrom(backIntersection.IntersectionPoint);
                    HasIntersected(wallFront, secondSegment);
                    HasIntersected(firstSegment, wallBack);
                    wall.WallSides[1].Segments.Clear();
                    return true;
                }
            }
            // Reached when both other walls touched the loose end but no tested corner pair met on
            // an end edge of wall. Nothing has been modified at this point.
            return false;
        }
    }
}
