/*
 * Decides whether the start or the end cap of one wall touches another wall in the top view,
 * working only on each wall's four-corner outline TopViewEdgesIntersected. Corners 0–1 and 2–3
 * serve as the two side edges, 0–3 as the start cap and 1–2 as the end cap. IsEndConnected runs
 * three cases in a fixed order. The first two apply when both side lines of the other wall cross
 * one side line of this wall away from any corner, and they settle the answer from the cap alone.
 * Otherwise the third case runs a long chain of point-on-outline, point-on-segment, containment
 * and line-crossing tests, where the first test that fires decides the result. All geometry goes
 * through the imported Intersection2, Line2 and Vector2 helpers and the shared Tolerance value.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// Summary description for WallIntersector.
    /// </summary>
    public sealed partial class WallIntersector
    {
        #region Private methods

        /// <summary>
        /// Returns true when the cap of wall selected by atStart (corners 0 and 3 for the start, 1
        /// and 2 for the end) is judged to meet otherWall. Both walls must be non-null, and both
        /// outlines must be indexable at 0 to 3, or the first access throws. The order of the
        /// checks is part of the result: a later rule that would return true is never reached once
        /// an earlier rule has returned false, and the reverse also holds.
        /// </summary>
        private static bool IsEndConnected(BaseWall wall, BaseWall otherWall, bool atStart)
        {
            #region Case 1

            Intersection2.LineIntersectionResult first = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1],
                                                                                        wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
            Intersection2.LineIntersectionResult second = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3],
                                                           wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
            // Case 1 needs both results to be real crossings, with Hit set and Type equal to
            // Intersection. It also needs IsPointOfPoly to reject both crossing points on both
            // outlines. A typical match is the other wall passing fully across this wall's side
            // line, for example in a T-junction, giving two crossings that are clear of every
            // corner.
            if ((first.Hit && first.Type == Intersection2.LineIntersectionType.Intersection &&
                    second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection) &&
                    !wall.TopViewEdgesIntersected.IsPointOfPoly(first.IntersectionPoint, true) && !wall.TopViewEdgesIntersected.IsPointOfPoly(second.IntersectionPoint, true) &&
                    !otherWall.TopViewEdgesIntersected.IsPointOfPoly(first.IntersectionPoint, true) && !otherWall.TopViewEdgesIntersected.IsPointOfPoly(second.IntersectionPoint, true))
            {
                // Once the Case 1 condition holds, every path in this block returns. Case 2 and
                // Case 3 are therefore never evaluated for this pair, whatever the cap test below
                // decides.
                if (atStart)
                {
                    // The start cap runs from corner 0 to corner 3 of this wall's outline.
                    Line2 startEdge = new Line2(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3]);
                    // If both start cap endpoints lie within Tolerance on the other wall's side
                    // segment 0–1, the cap sits along that side and the walls count as connected.
                    if (startEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance) && startEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance))
                        return true;
                    // Same test against the other wall's opposite side segment 2–3.
                    if (startEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance) && startEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance))
                        return true;
                    // Also connected when any of the other wall's four corners lies on the start
                    // cap. This call passes no Tolerance argument, unlike the two tests above.
                    if (otherWall.TopViewEdgesIntersected[0].OnLineSegment(startEdge.p1, startEdge.p2) || otherWall.TopViewEdgesIntersected[1].OnLineSegment(startEdge.p1, startEdge.p2) ||
                        otherWall.TopViewEdgesIntersected[2].OnLineSegment(startEdge.p1, startEdge.p2) || otherWall.TopViewEdgesIntersected[3].OnLineSegment(startEdge.p1, startEdge.p2))
                        return true;
                    // The side lines cross cleanly but the start cap touches nothing, so the start
                    // is reported as not connected, and no later case gets a chance to decide
                    // otherwise.
                    return false;
                }

                // End branch: identical tests, using the end cap from corner 1 to corner 2 in
                // place of the start cap.
                Line2 endEdge = new Line2(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]);
                if (endEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance) && endEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance))
                    return true;
                if (endEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance) && endEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance))
                    return true;
                if (otherWall.TopViewEdgesIntersected[0].OnLineSegment(endEdge.p1, endEdge.p2) || otherWall.TopViewEdgesIntersected[1].OnLineSegment(endEdge.p1, endEdge.p2) ||
                    otherWall.TopViewEdgesIntersected[2].OnLineSegment(endEdge.p1, endEdge.p2) || otherWall.TopViewEdgesIntersected[3].OnLineSegment(endEdge.p1, endEdge.p2))
                    return true;
                // End cap not touching despite the clean crossing, so the result is false without
                // falling through to Case 2.
                return false;
            }

            #endregion Case 1

            #region Case 2
            first = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
            second = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
            // Same acceptance rule as Case 1: two real crossings, neither of them a point of
            // either outline as IsPointOfPoly reports it.
            if ((first.Hit && first.Type == Intersection2.LineIntersectionType.Intersection &&
                    second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection) &&
                    !wall.TopViewEdgesIntersected.IsPointOfPoly(first.IntersectionPoint, true) && !wall.TopViewEdgesIntersected.IsPointOfPoly(second.IntersectionPoint, true) &&
                    !otherWall.TopViewEdgesIntersected.IsPointOfPoly(first.IntersectionPoint, true) && !otherWall.TopViewEdgesIntersected.IsPointOfPoly(second.IntersectionPoint, true))
            {
                // As in Case 1, the start branch decides from the start cap 0–3 alone and always
                // returns.
                if (atStart)
                {
                    Line2 startEdge = new Line2(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3]);
                    if (startEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance) && startEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance))
                        return true;
                    if (startEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance) && startEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance))
                        return true;
                    if (otherWall.TopViewEdgesIntersected[0].OnLineSegment(startEdge.p1, startEdge.p2) || otherWall.TopViewEdgesIntersected[1].OnLineSegment(startEdge.p1, startEdge.p2) ||
                        otherWall.TopViewEdgesIntersected[2].OnLineSegment(startEdge.p1, startEdge.p2) || otherWall.TopViewEdgesIntersected[3].OnLineSegment(startEdge.p1, startEdge.p2))
                        return true;
                    return false;
                }
                // End branch of Case 2, deciding from the end cap 1–2 alone.
                Line2 endEdge = new Line2(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]);
                if (endEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance) && endEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], Tolerance))
                    return true;
                if (endEdge.p1.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance) && endEdge.p2.OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], Tolerance))
                    return true;
                if (otherWall.TopViewEdgesIntersected[0].OnLineSegment(endEdge.p1, endEdge.p2) || otherWall.TopViewEdgesIntersected[1].OnLineSegment(endEdge.p1, endEdge.p2) ||
                    otherWall.TopViewEdgesIntersected[2].OnLineSegment(endEdge.p1, endEdge.p2) || otherWall.TopViewEdgesIntersected[3].OnLineSegment(endEdge.p1, endEdge.p2))
                    return true;
                // No touching cap after a clean crossing of side 2–3 gives false, so Case 3 is
                // skipped.
                return false;
            }

            #endregion Case 2

            #region Case 3

            // Case 3 handles every pair for which neither side line of this wall was crossed
            // cleanly twice. The start branch tests corners 0 and 3; the else branch mirrors it
            // with corners 1 and 2.
            if (atStart)
            {
                // Uses the IsPointOfPoly overload that takes Tolerance, not the boolean flag used
                // in the Case 1 and Case 2 conditions.
                if (otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[0], Tolerance))
                    return true;
                if (otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[3], Tolerance))
                    return true;
                // The next eight tests check start corners 0 and 3 against each of the other
                // wall's four edges in turn (0–1, 3–0, 2–3, 1–2), with no tolerance argument. A
                // corner lying on any edge returns true at once.
                if (wall.TopViewEdgesIntersected[0].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]))
                    return true;
                if (wall.TopViewEdgesIntersected[3].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]))
                    return true;
                if (wall.TopViewEdgesIntersected[0].OnLineSegment(otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]))
                    return true;
                if (wall.TopViewEdgesIntersected[3].OnLineSegment(otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]))
                    return true;
                if (wall.TopViewEdgesIntersected[0].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]))
                    return true;
                if (wall.TopViewEdgesIntersected[3].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]))
                    return true;
                if (wall.TopViewEdgesIntersected[0].OnLineSegment(otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]))
                    return true;
                if (wall.TopViewEdgesIntersected[3].OnLineSegment(otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]))
                    return true;
                // When either start corner is inside the other outline, it is enough for the start
                // cap 3–0 to cross either cap of the other wall. Only Type is checked here; Hit is
                // not consulted.
                if (otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0]) || otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3]))
                {
                    first = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                    if (first.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                    first = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]);
                    if (first.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                }

                // Corner 0 inside the other wall: connected when both this wall's side 0–1 and its
                // start cap cross the same cap of the other wall, first the cap 1–2 and then the
                // cap 3–0.
                if (otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0]))
                {
                    first = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                    second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                    if (first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                    first = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]);
                    second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]);
                    if (first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                }

                // Corner 3 inside the other wall: same pairing test, using this wall's side 2–3
                // together with the start cap.
                if (otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3]))
                {
                    first = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                    second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                    if (first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                    first = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]);
                    second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]);
                    if (first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                }

                // Recomputes the Case 1 pair of crossings against side 0–1, because the blocks
                // above overwrote first and second.
                first = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                second = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                // The two rejection filters in this block are skipped when either wall is a
                // DivideRoomWall, so such pairs go on to the later tests even when their sides
                // cross like a through-wall.
                if (!(wall is DivideRoomWall) && !(otherWall is DivideRoomWall))
                {
                    // Rejects the pair when both of the other wall's side lines cross this wall's
                    // side 0–1. It also rejects when one crosses and the other overlaps while the
                    // matching corner of the other wall lies inside this wall. Example: first is
                    // Intersection, second is Overlap, and other corner 0 is inside this outline,
                    // so the result is false.
                    if ((first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Intersection) ||
                        (first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Overlap && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0])) ||
                        (first.Type == Intersection2.LineIntersectionType.Overlap && second.Type == Intersection2.LineIntersectionType.Intersection && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3])))
                    {
                        return false;
                    }

                    first = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                    second = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                    if ((first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Intersection) ||
                        (first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Overlap && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0])) ||
                        (first.Type == Intersection2.LineIntersectionType.Overlap && second.Type == Intersection2.LineIntersectionType.Intersection && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3])))
                    {
                        return false;
                    }
                }

                // Applies to every wall type. When both of the other wall's side lines cross side
                // 0–1 with Hit set, the start stays connected only if corner 0 or corner 3 is a
                // point of the other outline.
                first = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                second = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                if (first.Hit && first.Type == Intersection2.LineIntersectionType.Intersection &&
                    second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    if (!(otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[0], true) || otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[3], true)))
                        return false;
                }

                // Overlap on side 0–1 plus a crossing on 2–3, with other corner 3 inside this
                // wall, gives false. For pairs without a DivideRoomWall, the identical combination
                // already returned false in the filter above.
                if (first.Type == Intersection2.LineIntersectionType.Overlap && second.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3]))
                        return false;
                }

                // Mirror of the previous rule: a crossing plus an overlap, with other corner 0
                // inside this wall, gives false.
                if (first.Type == Intersection2.LineIntersectionType.Intersection && second.Type == Intersection2.LineIntersectionType.Overlap)
                {
                    if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0]))
                        return false;
                }

                // Same corner-on-outline requirement as the side 0–1 check, now for crossings
                // against this wall's side 2–3.
                first = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                second = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                if (first.Hit && first.Type == Intersection2.LineIntersectionType.Intersection &&
                    second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    if (!(otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[0], true) || otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[3], true)))
                        return false;
                }

                // The argument order is swapped: this wall's side 0–1 is tested against both of
                // the other wall's sides. After two real crossings, false is returned unless
                // corner 0 or corner 1 of this wall lies on one of the other wall's side segments.
                first = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]);
                second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]);
                if (first.Hit && first.Type == Intersection2.LineIntersectionType.Intersection &&
                    second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    if (!wall.TopViewEdgesIntersected[0].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]) &&
                        !wall.TopViewEdgesIntersected[0].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]) &&
                        !wall.TopViewEdgesIntersected[1].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]) &&
                        !wall.TopViewEdgesIntersected[1].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]))
                        return false;
                }

                // This IsPointInside overload takes two extra boolean arguments. If either start
                // corner passes it, the start is connected.
                if (otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0], true, true) || otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3], true, true))
                    return true;

                // Walks every point of the other outline, not only the four indexed corners. Any
                // point lying on the start cap 3–0 means connected.
                foreach (Vector2 op in otherWall.TopViewEdgesIntersected.Points)
                {
                    if (op.OnLineSegment(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]))
                        return true;
                }

                // The start cap crossing the other wall's start cap 0–3 counts as connected.
                second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3]);
                if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                    return true;

                // The start cap crossing the other wall's end cap 1–2 also counts as connected.
                second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                    return true;

                // Each of the next four blocks requires one of the other wall's corners inside
                // this outline and a given start corner outside the other outline, then tests a
                // start cap crossing against one of the other wall's caps.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3]))
                    {
                        second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3]);
                        if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // Other corner 1 inside this wall and start corner 0 outside the other wall: tests
                // the start cap against the other wall's cap 1–2.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[1]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0]))
                    {
                        second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                        if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // Other corner 2 inside and start corner 3 outside: tests the start cap against
                // the other wall's cap 1–2 again.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[2]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3]))
                    {
                        second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                        if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // Other corner 3 inside and start corner 0 outside: tests the start cap against
                // the other wall's cap 0–3.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0]))
                    {
                        second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3]);
                        if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // Covers the case where a whole cap of the other wall (corners 0 and 3, or 1 and
                // 2) lies inside this wall. Example: the other wall's cap 0–3 sits inside this
                // outline while the start cap cuts across both of its sides, so both nested
                // crossings hit and the result is true.
                if ((wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0])
                    && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3])) ||
                    (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[1]) && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[2])))
                {
                    // Start cap against the other wall's side 0–1; only if this crosses is side
                    // 2–3 tested next.
                    second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]);
                    if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                    {
                        second = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]);
                        if (second.Hit && second.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }
            }
            else
            {
                // End branch: every test of the start branch repeated for end corners 1 and 2,
                // starting with IsPointOfPoly within Tolerance.
                if (otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[1], Tolerance))
                    return true;
                if (otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[2], Tolerance))
                    return true;
                // Corners 1 and 2 are checked against each of the other wall's four edges without
                // tolerance; any hit returns true.
                if (wall.TopViewEdgesIntersected[1].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]))
                    return true;
                if (wall.TopViewEdgesIntersected[2].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]))
                    return true;
                if (wall.TopViewEdgesIntersected[1].OnLineSegment(otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]))
                    return true;
                if (wall.TopViewEdgesIntersected[2].OnLineSegment(otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]))
                    return true;
                if (wall.TopViewEdgesIntersected[1].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]))
                    return true;
                if (wall.TopViewEdgesIntersected[2].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]))
                    return true;
                if (wall.TopViewEdgesIntersected[1].OnLineSegment(otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]))
                    return true;
                if (wall.TopViewEdgesIntersected[2].OnLineSegment(otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]))
                    return true;

                // Either end corner inside the other wall: connected when the end cap 1–2 crosses
                // either cap of the other wall. As in the start branch, only Type is checked.
                if (otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[1]) || otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[2]))
                {
                    Intersection2.LineIntersectionResult endResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                    if (endResult.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                    endResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0]);
                    if (endResult.Type == Intersection2.LineIntersectionType.Intersection)
                        return true;
                }

                // frontResult and backResult hold the crossings of the other wall's sides 0–1 and
                // 2–3 with this wall's side 0–1.
                Intersection2.LineIntersectionResult frontResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                Intersection2.LineIntersectionResult backResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                // As in the start branch, the rejection filters below do not apply when either
                // wall is a DivideRoomWall.
                if (!(wall is DivideRoomWall) && !(otherWall is DivideRoomWall))
                {
                    // Same rejection shape as the start branch, but the containment checks use the
                    // other wall's corners 1 and 2 instead of 0 and 3.
                    if ((frontResult.Type == Intersection2.LineIntersectionType.Intersection && backResult.Type == Intersection2.LineIntersectionType.Intersection) || (
                        frontResult.Type == Intersection2.LineIntersectionType.Intersection && backResult.Type == Intersection2.LineIntersectionType.Overlap &&
                        wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[1])) || (
                        frontResult.Type == Intersection2.LineIntersectionType.Overlap && backResult.Type == Intersection2.LineIntersectionType.Intersection
                        && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[2])))
                    {
                        return false;
                    }

                    frontResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                    backResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                    if ((frontResult.Type == Intersection2.LineIntersectionType.Intersection && backResult.Type == Intersection2.LineIntersectionType.Intersection) || (
                            frontResult.Type == Intersection2.LineIntersectionType.Intersection && backResult.Type == Intersection2.LineIntersectionType.Overlap &&
                            wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[1])) || (
                            frontResult.Type == Intersection2.LineIntersectionType.Overlap && backResult.Type == Intersection2.LineIntersectionType.Intersection
                            && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[2])))
                    {
                        return false;
                    }
                }

                // Recomputed because the filter block may have reassigned both results to the side
                // 2–3 crossings.
                frontResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                backResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]);
                if (frontResult.Hit && frontResult.Type == Intersection2.LineIntersectionType.Intersection &&
                    backResult.Hit && backResult.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    // Two real crossings of side 0–1 give false unless end corner 1 or end corner
                    // 2 is a point of the other outline.
                    if (!otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[1], true) && !otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[2], true))
                        return false;
                }

                // Overlap on one side and a crossing on the other gives false when the other
                // wall's corner 2 (and in the next rule, corner 1) lies inside this wall.
                if (frontResult.Type == Intersection2.LineIntersectionType.Overlap && backResult.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[2]))
                        return false;
                }

                if (frontResult.Type == Intersection2.LineIntersectionType.Intersection && backResult.Type == Intersection2.LineIntersectionType.Overlap)
                {
                    if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[1]))
                        return false;
                }

                // Here this wall's side 2–3 is tested against both of the other wall's sides,
                // whereas the start branch tested side 0–1 at this step.
                frontResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]);
                backResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3], otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]);
                if (frontResult.Hit && frontResult.Type == Intersection2.LineIntersectionType.Intersection &&
                    backResult.Hit && backResult.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    // After two real crossings, end corner 1 or 2 must be a point of the other
                    // outline, or the result is false.
                    if (!otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[1], true) && !otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[2], true))
                        return false;
                }

                // These two rules negate the containment test. They return false when the other
                // wall's corner 3, or in the next rule corner 0, is not inside this wall.
                if (frontResult.Type == Intersection2.LineIntersectionType.Overlap && backResult.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    if (!wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3]))
                        return false;
                }

                // Crossing on the other wall's side 0–1 and overlap on its side 2–3: false unless
                // the other wall's corner 0 is inside this outline.
                if (frontResult.Type == Intersection2.LineIntersectionType.Intersection && backResult.Type == Intersection2.LineIntersectionType.Overlap)
                {
                    if (!wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0]))
                        return false;
                }

                // Crossings of the other wall's sides with this wall's side 2–3, with the other
                // wall's lines passed first.
                frontResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                backResult = Intersection2.IntersectionTwoLines(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]);
                if (frontResult.Hit && frontResult.Type == Intersection2.LineIntersectionType.Intersection &&
                    backResult.Hit && backResult.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    // Same corner-on-outline requirement, applied to these recomputed results.
                    if (!otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[1], true) && !otherWall.TopViewEdgesIntersected.IsPointOfPoly(wall.TopViewEdgesIntersected[2], true))
                        return false;
                }

                // With the same two crossings, false is returned unless corner 2 or corner 3 of
                // this wall lies on one of the other wall's side segments.
                if (frontResult.Hit && frontResult.Type == Intersection2.LineIntersectionType.Intersection &&
                    backResult.Hit && backResult.Type == Intersection2.LineIntersectionType.Intersection)
                {
                    if (!wall.TopViewEdgesIntersected[2].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]) && !wall.TopViewEdgesIntersected[2].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]) &&
                        !wall.TopViewEdgesIntersected[3].OnLineSegment(otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]) && !wall.TopViewEdgesIntersected[3].OnLineSegment(otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]))
                        return false;
                }

                // Either end corner inside the other outline under the three-argument
                // IsPointInside means connected.
                if (otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[1], true, true) || otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[2], true, true))
                    return true;

                // Any point of the other outline lying on the end cap 1–2 means connected.
                foreach (Vector2 op in otherWall.TopViewEdgesIntersected.Points)
                {
                    if (op.OnLineSegment(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]))
                        return true;
                }

                // The end cap 1–2 crossing the other wall's start cap 0–3 counts as connected.
                Intersection2.LineIntersectionResult crossResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3]);
                if (crossResult.Hit && crossResult.Type == Intersection2.LineIntersectionType.Intersection)
                    return true;

                // Other corner 0 inside this wall and end corner 1 outside the other wall: tests
                // the end cap against the other wall's cap 0–3.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[1]))
                    {
                        crossResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[3]);
                        if (crossResult.Hit && crossResult.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // Other corner 1 inside and end corner 2 outside: tests the end cap against the
                // other wall's cap 1–2.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[1]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[2]))
                    {
                        crossResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                        if (crossResult.Hit && crossResult.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // Other corner 2 inside and end corner 1 outside: tests the end cap against the
                // other wall's cap 1–2.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[2]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[1]))
                    {
                        crossResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                        if (crossResult.Hit && crossResult.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // Other corner 3 inside and end corner 2 outside: tests the end cap against the
                // other wall's cap 1–2.
                if (wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3]))
                {
                    if (!otherWall.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[2]))
                    {
                        crossResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[1], otherWall.TopViewEdgesIntersected[2]);
                        if (crossResult.Hit && crossResult.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }

                // A whole cap of the other wall lies inside this wall. The end cap must then cross
                // both of the other wall's side lines, 0–1 first and then 2–3.
                if ((wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[0]) && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[3])) ||
                    wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[1]) && wall.TopViewEdgesIntersected.IsPointInside(otherWall.TopViewEdgesIntersected[2]))
                {
                    crossResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[0], otherWall.TopViewEdgesIntersected[1]);
                    if (crossResult.Hit && crossResult.Type == Intersection2.LineIntersectionType.Intersection)
                    {
                        crossResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[2], otherWall.TopViewEdgesIntersected[3]);
                        if (crossResult.Hit && crossResult.Type == Intersection2.LineIntersectionType.Intersection)
                            return true;
                    }
                }
            }

            // Reached from either branch of Case 3 when no rule returned; the pair is treated as
            // not connected at the chosen end.
            return false;

            #endregion  Case 3
        }

        #endregion Private methods
    }
}
