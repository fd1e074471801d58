/*
 * Maintains the segments on the four sides of walls in a floor plan: it trims, splits and joins
 * them where walls meet, links neighbouring segments through ValidateNextSegment and their
 * Next/Previous, and records which walls intersect which. A side's fallback segment runs between
 * two corners of TopViewEdgesIntersected, corner id to corner id+1 with 3 wrapping to 0. The join
 * helpers that take a wall and a side index, and UpdateTopBottomSegment, fetch a side's first or
 * last segment and create that fallback first when the side is empty. Segments are removed in two
 * steps: a pass sets Divided on segments lying at a wall's corners or inside an outline, then
 * ProcessSharedWallSegments drops every flagged segment and re-sorts the list. SetNextSegments
 * builds forward chains on sides 0 and 2, and SetWallIntersection spreads intersection records
 * between walls in both directions.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Model;
using Brivelin.CySolid;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
    {
        #region Main Methods

        /// <summary>
        /// Links each segment on sides 0 and 2 of w to the segments that follow it. The wall list
        /// passed to the three-argument CreateSegmentHead holds every other BaseWall of the foil,
        /// told apart by ObjectGuid, with w added last. Each walk starts at an existing segment and
        /// sets t.Next to each segment produced. It stops when the producer returns null, when it
        /// repeats a segment already seen, or when it comes back to the starting segment.
        /// </summary>
        public static void SetNextSegments(BaseWall w, BFoil foil, BStory story)
        {
            BaseObjectCollList bList = new BaseObjectCollList();
            foreach (BaseObject b in foil.BaseObjectList)
            {
                if (b is BaseWall)
                {
                    if (b.ObjectGuid != w.ObjectGuid)
                        bList.Add(b as BaseWall);
                }
            }
            int test = bList.Add(w);

            // checkList holds the segments already linked during the current side's walk, so a
            // producer that keeps returning old segments cannot loop forever; it is cleared before
            // the second side is walked.
            WallSegmentList checkList = new WallSegmentList();
            foreach (WallSegment segment in w.WallSides[0].Segments)
            {
                WallSegment t = segment;
                WallSegment test1 = CreateSegmentHead(t, bList, true);
                while (test1 != null)
                {
                    if (checkList.Contains(test1))
                        break;

                    int neil = checkList.Add(test1);
                    t.Next = test1;
                    // Reaching the starting segment means the chain has closed into a loop; its
                    // link has just been set, so the walk ends here.
                    if (test1 == segment)
                        break;
                    t = test1;
                    test1 = CreateSegmentHead(t, bList, true);
                }
            }


            checkList.Clear();
            foreach (WallSegment s in w.WallSides[2].Segments)
            {
                WallSegment t = s;
                WallSegment test1 = CreateSegmentHead(t, bList, true);
                while (test1 != null)
                {
                    if (checkList.Contains(test1))
                        break;

                    int neil = checkList.Add(test1);
                    t.Next = test1;
                    if (test1 == s)
                        break;

                    t = test1;
                    test1 = CreateSegmentHead(t, bList, true);
                }
            }

            checkList.Clear();
        }

        #endregion

        #region Wall Side Generation


        /// <summary>
        /// Removes every segment whose Divided flag is set. Each pass rescans from index 0 and
        /// removes only the first flagged segment, because RemoveAt shifts later indices. For flags
        /// [F, T, F, T], the first pass removes index 1, the second finds the old index 3 at index
        /// 2, and the third finds none. The list is re-sorted with WallSegmentComparer only when at
        /// least one segment was removed.
        /// </summary>
        private static void ProcessSharedWallSegments(WallSegmentList L)
        {
            int combineSegments = 0;
            bool shared = true;
            bool changed = false;
            while (shared)
            {
                shared = false;
                for (int i = 0; i < L.Count; i++)
                {
                    if (L[i].Divided)
                    {
                        shared = true;
                        changed = true;
                        combineSegments = i;
                        break;
                    }
                }

                if (!shared)
                    break;

                L.RemoveAt(combineSegments);
            }

            if (changed)
                L.Sort(new WallSegmentComparer());
        }


        /// <summary>
        /// Returns false when the wall is null or when side i has a null or empty segment list.
        /// WallSides[i] itself is read without a check, so i must be a valid side index.
        /// </summary>
        private static bool ValidateExtendedWallSide(BaseWall w, int i)
        {
            if (w == null)
                return false;

            if (w.WallSides[i].Segments == null || w.WallSides[i].Segments.Count == 0)
                return false;

            return true;
        }



        /// <summary>
        /// Adds a new segment to S's side, built from S's side and end points. When bFront is true
        /// it is inserted at index 0 and S.Previous is passed to ValidateNextSegment ahead of it;
        /// otherwise it is appended and S.Next is passed after it. Returns the new segment, or null
        /// when S is null.
        /// </summary>
        private static WallSegment CreateSegmentHead(WallSegment S, bool bFront)
        {
            if (S == null)
                return null;

            WallSegment s = new WallSegment(S.WallSide, S.p1, S.p2);

            if (bFront)
            {
                S.WallSide.Segments.Insert(0, s);

                ValidateNextSegment(S.Previous, s);
            }
            else
            {
                int test = S.WallSide.Segments.Add(s);

                ValidateNextSegment(s, S.Next);
            }

            return s;
        }

        /// <summary>
        /// Snaps one end of s to a segment of another wall that adjoins side 1 or side 3 of w2,
        /// then links the two. Only id 2 and id 0 are handled; any other id changes nothing. For id
        /// 2, the end case uses the Next of side 1's last segment and the start case uses the
        /// Previous of side 3's first segment; id 0 swaps sides 1 and 3. A neighbour is used only
        /// when it exists and its side belongs to a wall other than w2.
        /// </summary>
        private static void SetHeadConnection(WallSegment s, BaseWall w2,
            int id, bool bEnd)
        {
            if (id == 2)
            {
                if (bEnd)
                {
                    if (w2.WallSides[1].Segments.Count > 0)
                    {
                        WallSegment t =
                            w2.WallSides[1].Segments[
                            w2.WallSides[1].Segments.Count - 1].Next;

                        if (t != null &&
                            t.WallSide.Owner != w2)
                        {
                            // The end of s takes the start point of the following segment, so the
                            // two meet before they are linked.
                            s.p2.CopyValuesFrom(t.p1);

                            ValidateNextSegment(s, t);
                        }
                    }
                }
                else
                {
                    if (w2.WallSides[3].Segments.Count > 0)
                    {
                        WallSegment t =
                            w2.WallSides[3].Segments[0].Previous;

                        if (t != null)
                        {
                            if (t.WallSide.Owner != w2)
                            {
                                // The start of s takes the end point of the preceding segment,
                                // then t is linked ahead of s.
                                s.p1.CopyValuesFrom(t.p2);

                                ValidateNextSegment(t, s);
                            }
                        }
                    }
                }
            }

            if (id == 0)
            {
                if (bEnd)
                {
                    if (w2.WallSides[3].Segments.Count > 0)
                    {
                        WallSegment t =
                            w2.WallSides[3].Segments[
                            w2.WallSides[3].Segments.Count - 1].Next;

                        if (t != null &&
                            t.WallSide.Owner != w2)
                        {
                            s.p2.CopyValuesFrom(t.p1);

                            ValidateNextSegment(s, t);
                        }
                    }
                }
                else
                {
                    if (w2.WallSides[1].Segments.Count > 0)
                    {
                        WallSegment t =
                            w2.WallSides[1].Segments[0].Previous;

                        if (t != null &&
                            t.WallSide.Owner != w2)
                        {
                            s.p1.CopyValuesFrom(t.p2);

                            ValidateNextSegment(t, s);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Appends to side id a segment running from corner id to corner id+1 of the intersected
        /// outline; id 3 wraps, giving corners 3 and 0.
        /// </summary>
        private static void CreateTopBottomSegment(BaseWall w, int id, bool bFront)
        {
            int newid = id + 1;
            if (newid >= 4)
                newid = 0;

            WallSegment s = new WallSegment(w.WallSides[id], w.TopViewEdgesIntersected[id],
                w.TopViewEdgesIntersected[newid]);

            int test = w.WallSides[id].Segments.Add(s);
        }

        /// <summary>
        /// Returns the first segment of side id when bFront is true and the last one otherwise;
        /// with a single segment both are the same. Returns null when ValidateExtendedWallSide
        /// fails.
        /// </summary>
        private static WallSegment GetTopBottomSegment(BaseWall w, int id, bool bFront)
        {
            if (!ValidateExtendedWallSide(w, id))
                return null;

            if (!bFront)
                return w.WallSides[id].Segments[w.WallSides[id].Segments.Count - 1];

            return w.WallSides[id].Segments[0];
        }

        /// <summary>
        /// Works like GetTopBottomSegment, except that an empty side first gets its
        /// corner-to-corner segment from CreateTopBottomSegment. The result is therefore non-null
        /// whenever w and the side's segment list exist.
        /// </summary>
        private static WallSegment GetTopBottomSegmentExtended(BaseWall w, int id, bool bFront)
        {
            if (!ValidateExtendedWallSide(w, id))
                CreateTopBottomSegment(w, id, bFront);

            return GetTopBottomSegment(w, id, bFront);
        }

        /// <summary>
        /// Finds the joint point between w1 and w2 and writes it to vHeadTail; when the result is
        /// false, vHeadTail is left unchanged. bHead true asks for a head joint and false for a
        /// tail joint. P and N are used only through their dot product, and a magnitude above 0.999
        /// counts as parallel.
        /// </summary>
        private static bool ValidateCreateUnionSegments(WallSegment w1, WallSegment w2,
            Vector2 P, Vector2 N, bool bHead, ref Vector2 vHeadTail)
        {
            double ddot = P.DotProduct(N);

            if (!bHead)
            {
                try
                {
                    // Parallel tail case: the point that CreateCollinearPoint gives on w2 for
                    // minus the gap from w1.p2 to w2.p1 must coincide with w1.p2 to be accepted as
                    // the joint.
                    if (Math.Abs(ddot) > 0.999)
                    {
                        double distance = w1.p2.GetDistanceTo(w2.p1);

                        Vector2 v = w2.CreateCollinearPoint(-distance);
                        if (v.NearEqual(w1.p2))
                        {
                            vHeadTail = v;
                            return true;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any exception in the parallel check is logged with its stack trace, and the
                    // test ends with false.
                    Logging.Log(null, ex.StackTrace, LoggingType.Error);
                    return false;
                }
            }

            // A parallel tail that failed the collinear test is not joined by a line intersection
            // either.
            if (!bHead && Math.Abs(ddot) > 0.999)
                return false;

            var result = Intersection2.IntersectionTwoLines(w1, w2);
            if (result.Hit &&
                result.Type != Intersection2.LineIntersectionType.NoIntersection)
            {
                // A head needs a proper crossing (Type Intersect); a tail accepts any hit type
                // except Intersect and NoIntersection.
                if (bHead && result.Type != Intersection2.LineIntersectionType.Intersect)
                    return false;
                else if (!bHead && result.Type == Intersection2.LineIntersectionType.Intersect)
                    return false;

                vHeadTail = result.IntersectionPoint;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Checks whether P can be the joint between the end segment of w1's side id1 and that of
        /// w2's side id2. c1 points from A1.p1 to P, and c2 points from P to A2.p2. P is rejected
        /// when either direction is zero, which means P sits on A1.p1 or on A2.p2. It is also
        /// rejected when either direction is near the opposite of its segment's own direction,
        /// which means P lies behind A1's start or beyond A2's end. An empty side gets its
        /// corner-to-corner segment created as a side effect.
        /// </summary>
        private static bool ValidateCreateUnionSegments(BaseWall w1, int id1, bool bf1,
            BaseWall w2, int id2, bool bf2, Vector2 P)
        {
            WallSegment A1 = GetTopBottomSegment(w1, id1, bf1);
            if (A1 == null)
                A1 = GetTopBottomSegmentExtended(w1, id1, bf1);

            WallSegment A2 = GetTopBottomSegment(w2, id2, bf2);
            if (A2 == null)
                A2 = GetTopBottomSegmentExtended(w2, id2, bf2);

            if (A1 == null || A2 == null)
                return false;

            Vector2 d1 = A1.p2.SubtractNormalized(A1.p1);
            Vector2 d2 = A2.p2.SubtractNormalized(A2.p1);
            Vector2 c1 = P.SubtractNormalized(A1.p1);
            Vector2 c2 = A2.p2.SubtractNormalized(P);

            if (c1.NearEqual(d1.Inverted()) ||
                c1.NearEqual(Vector2.zeroVector))
                return false;

            if (c2.NearEqual(d2.Inverted()) ||
                c2.NearEqual(Vector2.zeroVector))
                return false;

            return true;
        }

        /// <summary>
        /// Intersects the lines of the two end segments and passes the crossing point to the
        /// point-checking overload. Returns false when the lines do not hit.
        /// </summary>
        private static bool ValidateCreateUnionSegments(BaseWall w1, int id1, bool bf1,
            BaseWall w2, int id2, bool bf2)
        {
            WallSegment a1 = GetTopBottomSegment(w1, id1, bf1);
            if (a1 == null)
                a1 = GetTopBottomSegmentExtended(w1, id1, bf1);

            WallSegment a2 = GetTopBottomSegment(w2, id2, bf2);
            if (a2 == null)
                a2 = GetTopBottomSegmentExtended(w2, id2, bf2);

            if (a1 == null || a2 == null)
                return false;

            Intersection2.LineIntersectionResult result =
                Intersection2.IntersectionTwoLines(a1, a2);
            if (result.Hit)
                return ValidateCreateUnionSegments(w1, id1, bf1, w2, id2, bf2,
                    result.IntersectionPoint);

            return false;
        }

        /// <summary>
        /// Joins A1 to A2 at P, changing both segments rather than only checking them. A1's end and
        /// A2's start both take P's values, and A1 is linked ahead of A2. A1's predecessor, if any,
        /// is then passed to ValidateNextSegment again with A1. Returns false only when an argument
        /// is null.
        /// </summary>
        private static bool ValidateCreateUnionSegments(WallSegment A1, WallSegment A2,
            Vector2 P)
        {
            if (A1 == null || A2 == null || P == null)
                return false;

            A1.p2.CopyValuesFrom(P);
            A2.p1.CopyValuesFrom(P);

            ValidateNextSegment(A1, A2);

            WallSegment pw1 = A1.Previous;
            if (pw1 != null)
                ValidateNextSegment(pw1, A1);

            return true;
        }

        /// <summary>
        /// Joins A1 and A2 where their lines properly cross (Type Intersect). For any other
        /// outcome, A2's start is moved onto A1's current end instead. Returns false only for a
        /// null argument.
        /// </summary>
        private static bool ValidateCreateUnionSegment(WallSegment A1, WallSegment A2)
        {
            if (A1 == null || A2 == null)
                return false;

            var result = Intersection2.IntersectionTwoLines(A1, A2);
            if (result.Hit)
                if (result.Type == Intersection2.LineIntersectionType.Intersect)
                    return ValidateCreateUnionSegments(A1, A2,
                        result.IntersectionPoint);

            return ValidateCreateUnionSegments(A1, A2, A1.p2);
        }

        /// <summary>
        /// Joins the end segments of the two sides at the given point P, first creating a
        /// corner-to-corner segment on an empty side. P is used as given, with no direction check.
        /// </summary>
        private static bool CreateUnionSegments(BaseWall w1, int id1, bool bf1,
            BaseWall w2, int id2, bool bf2, Vector2 P)
        {
            WallSegment a1 = GetTopBottomSegment(w1, id1, bf1);
            if (a1 == null)
                a1 = GetTopBottomSegmentExtended(w1, id1, bf1);

            WallSegment a2 = GetTopBottomSegment(w2, id2, bf2);
            if (a2 == null)
                a2 = GetTopBottomSegmentExtended(w2, id2, bf2);

            if (a1 == null || a2 == null)
                return false;

            return ValidateCreateUnionSegments(a1, a2, P);
        }

        /// <summary>
        /// Joins the two sides' end segments at their line intersection. Unlike the two-segment
        /// overload, it accepts any hit type, and it returns false without moving any point when
        /// the lines do not hit.
        /// </summary>
        private static bool ValidateCreateUnionSegment(BaseWall w1, int id1, bool bf1,
            BaseWall w2, int id2, bool bf2)
        {
            WallSegment a1 = GetTopBottomSegment(w1, id1, bf1);
            if (a1 == null)
                a1 = GetTopBottomSegmentExtended(w1, id1, bf1);

            WallSegment a2 = GetTopBottomSegment(w2, id2, bf2);
            if (a2 == null)
                a2 = GetTopBottomSegmentExtended(w2, id2, bf2);

            if (a1 == null || a2 == null)
                return false;

            var result =
                Intersection2.IntersectionTwoLines(a1, a2);

            if (result.Hit)
                return ValidateCreateUnionSegments(a1, a2, result.IntersectionPoint);

            return false;
        }



        private static void ClearSegments(BaseWall w, int id)
        {
            w.WallSides[id].Segments.Clear();
        }

        /// <summary>
        /// Replaces all segments of side id with one segment from p to p2. The side's first segment
        /// is read before the list is cleared, so its Previous and Next can be linked to the
        /// replacement. When the side was empty, the new segment gets no links.
        /// </summary>
        private static WallSegment CreateConnectedSegments(BaseWall w, int id,
            Vector2 p, Vector2 p2)
        {
            WallSegment ws = GetTopBottomSegment(w, id, true);

            ClearSegments(w, id);

            WallSegment s = null;
            if (ws != null)
            {
                s = new WallSegment(ws.WallSide, p, p2);
                int neil = w.WallSides[id].Segments.Add(s);
                ValidateNextSegment(ws.Previous, s);
                ValidateNextSegment(s, ws.Next);
            }
            else
            {
                s = new WallSegment(w.WallSides[id], p, p2);
                int neil = w.WallSides[id].Segments.Add(s);
            }

            return s;
        }

        /// <summary>
        /// Moves the start of side id's first segment (bHead true) or the end of its last segment
        /// (bHead false) to p. An empty side first gets a corner-to-corner segment.
        /// </summary>
        private static void UpdateTopBottomSegment(BaseWall w, int id, Vector2 p, bool bHead)
        {
            WallSegment s = GetTopBottomSegment(w, id, bHead);
            if (s == null)
                s = GetTopBottomSegmentExtended(w, id, bHead);

            if (bHead)
                s.p1.CopyValuesFrom(p);
            else
                s.p2.CopyValuesFrom(p);
        }


        /// <summary>
        /// Removes segments from every side of each wall in wallList and of w. A segment is removed
        /// when both of its end points lie inside another wall's TopViewEdges outline and also
        /// inside that wall's TopViewEdgesIntersected outline. w is added to the list for this pass
        /// and removed from it again at the end.
        /// </summary>
        private static void CleanUpWallSides(BaseObjectCollList wallList, BaseWall w)
        {
            #region clean storage methods

            int test = wallList.Add(w);

            #region Remove overlapping wallsegments
            foreach (BaseWall w1 in wallList)
            {
                // These flags are declared per outer wall and reset for each segment checked, so
                // a segment is removed only when both of its own tests are true.
                bool bIsPointInside = false;
                bool bIsPointInside2 = false;

                foreach (BaseWall w2 in wallList)
                {
                    if (w2 == w1)
                        continue;

                    for (int k = 0; k < 4; k++)
                    {
                        // The segments to drop are collected first and removed after the scan, so
                        // the list being enumerated is not changed inside its own foreach.
                        WallSegmentList removalList = new WallSegmentList();
                        foreach (WallSegment ws in w1.WallSides[k].Segments)
                        {
                            bIsPointInside = false;
                            bIsPointInside2 = false;

                            if (w2.TopViewEdges.IsPointInside(ws.p1, true, true)
                                && w2.TopViewEdges.IsPointInside(ws.p2, true, true))
                                bIsPointInside = true;

                            if (w2.TopViewEdgesIntersected.IsPointInside(ws.p1, true, true)
                                && w2.TopViewEdgesIntersected.IsPointInside(ws.p2, true, true))
                                bIsPointInside2 = true;

                            if (bIsPointInside && bIsPointInside2)
                                removalList.Add(ws);
                        }

                        foreach (WallSegment ws in removalList)
                            w1.WallSides[k].Segments.Remove(ws);
                    }
                }
            }
            wallList.Remove(w);
            #endregion

            #endregion

        }

        /// <summary>
        /// Removes every segment whose length is within 0.0001 of zero, one per pass as in
        /// ProcessSharedWallSegments. The list is re-sorted only if something was removed.
        /// </summary>
        private static void CleanUpWallSegmentLength(WallSegmentList L)
        {
            int combineSegments = 0;
            bool shared = true;
            bool changed = false;
            while (shared)
            {
                shared = false;
                for (int i = 0; i < L.Count; i++)
                {
                    if (Util.NearZero(L[i].Length, 0.0001))
                    {
                        shared = true;
                        changed = true;
                        combineSegments = i;
                        break;
                    }
                }

                if (!shared)
                    break;

                L.RemoveAt(combineSegments);
            }

            if (changed)
                L.Sort(new WallSegmentComparer());
        }

        /// <summary>
        /// Flags and then removes segments of L that touch w's corners or lie within w. Four tests
        /// are tried in order, and a later test runs only when no earlier one flagged anything.
        /// Corners are indexes into TopViewEdgesIntersected.
        /// </summary>
        private static void DivideOneSegmentsByCorner(BaseWall w,
            WallSegmentList L, bool bFront)
        {
            bool bDivide = false;

            // Test 1, only when bFront is true: a segment that starts at corner 0 or 2, or ends at
            // corner 3 or 1.
            if (bFront)
            {
                foreach (WallSegment s in L)
                {
                    if ((s.p1.NearEqual(w.TopViewEdgesIntersected[0]) || s.p1.NearEqual(w.TopViewEdgesIntersected[2])))
                    {
                        s.Divided = true;
                        bDivide = true;
                    }
                    if ((s.p2.NearEqual(w.TopViewEdgesIntersected[3]) || s.p2.NearEqual(w.TopViewEdgesIntersected[1])))
                    {
                        s.Divided = true;
                        bDivide = true;
                    }
                }
            }

            // Test 2: a segment running exactly between corners 0 and 3, or between corners 1 and
            // 2, in either direction.
            if (!bDivide)
            {
                foreach (WallSegment s in L)
                {
                    if (s.p1.NearEqual(w.TopViewEdgesIntersected[0]))
                    {
                        if (s.p2.NearEqual(w.TopViewEdgesIntersected[3]))
                        {
                            s.Divided = true;
                            bDivide = true;
                        }
                    }
                    if (s.p1.NearEqual(w.TopViewEdgesIntersected[3]))
                    {
                        if (s.p2.NearEqual(w.TopViewEdgesIntersected[0]))
                        {
                            s.Divided = true;
                            bDivide = true;
                        }
                    }
                    if (s.p1.NearEqual(w.TopViewEdgesIntersected[1]))
                    {
                        if (s.p2.NearEqual(w.TopViewEdgesIntersected[2]))
                        {
                            s.Divided = true;
                            bDivide = true;
                        }
                    }
                    if (s.p1.NearEqual(w.TopViewEdgesIntersected[2]))
                    {
                        if (s.p2.NearEqual(w.TopViewEdgesIntersected[1]))
                        {
                            s.Divided = true;
                            bDivide = true;
                        }
                    }
                }
            }

            // Test 3: both end points inside the TopViewEdges outline, or both inside the
            // intersected outline. The continue skips the second check once the first has flagged
            // the segment.
            if (!bDivide)
            {
                foreach (WallSegment s in L)
                {
                    if (w.TopViewEdges.IsPointInside(s.p1, true, true)
                        && w.TopViewEdges.IsPointInside(s.p2, true, true))
                    {
                        s.Divided = true;
                        bDivide = true;
                        continue;
                    }

                    if (w.TopViewEdgesIntersected.IsPointInside(s.p1, true, true)
                        && w.TopViewEdgesIntersected.IsPointInside(s.p2, true, true))
                    {
                        s.Divided = true;
                        bDivide = true;
                    }
                }
            }

            // Test 4: one end point inside TopViewEdges and the other on any edge of the
            // intersected outline. Edge i runs from corner i to corner i+1, with 3 wrapping to 0.
            if (!bDivide)
            {
                foreach (WallSegment s in L)
                {
                    if (w.TopViewEdges.IsPointInside(s.p1, true, true))
                    {
                        for (int i = 0; i < 4; i++)
                        {
                            int j = i + 1;
                            if (j >= 4)
                                j = 0;
                            if (s.p2.OnLineSegment(w.TopViewEdgesIntersected[i],
                                w.TopViewEdgesIntersected[j], true))
                            {
                                s.Divided = true;
                                bDivide = true;
                                break;
                            }
                        }
                    }

                    if (w.TopViewEdges.IsPointInside(s.p2, true, true))
                    {
                        for (int i = 0; i < 4; i++)
                        {
                            int j = i + 1;
                            if (j >= 4)
                                j = 0;
                            if (s.p1.OnLineSegment(w.TopViewEdgesIntersected[i],
                                w.TopViewEdgesIntersected[j], true))
                            {
                                s.Divided = true;
                                bDivide = true;
                                break;
                            }
                        }
                    }
                }
            }

            // The flagged segments are removed here, and the list is re-sorted.
            if (bDivide)
                ProcessSharedWallSegments(L);
        }

        /// <summary>
        /// For each wall in L other than w, flags the segments of wsl whose two end points lie both
        /// inside that wall's intersected outline or both inside its TopViewEdges outline. The
        /// flagged segments are removed before the next wall is tested, so later walls see the
        /// shortened list.
        /// </summary>
        private static void DivideOneSegmentsByCorners(BaseObjectCollList L, BaseWall w,
            WallSegmentList wsl)
        {
            bool bDivided = false;

            foreach (BaseWall w2 in L)
            {
                if (w2 == w)
                    continue;

                bDivided = false;
                foreach (WallSegment ws in wsl)
                {
                    if ((w2.TopViewEdgesIntersected.IsPointInside(ws.p1, true, true) &&
                        w2.TopViewEdgesIntersected.IsPointInside(ws.p2, true, true)) ||
                        (w2.TopViewEdges.IsPointInside(ws.p1, true, true) &&
                        w2.TopViewEdges.IsPointInside(ws.p2, true, true)))
                    {
                        ws.Divided = true;
                        bDivided = true;
                    }
                }

                if (bDivided)
                    ProcessSharedWallSegments(wsl);
            }
        }

        /// <summary>
        /// Removes segments of lf whose ends are covered by the walls of li. When ApplyWallDividing
        /// holds for w and w2, or ValidateDividingBody fails, it uses the corner tests of
        /// DivideOneSegmentsByCorner on w2 instead, without the front-only test.
        /// </summary>
        private static void DivideWallFrontSegmentsByCorners(BaseWall w, BaseWall w2,
            BaseObjectCollList li, WallSegmentList lf)
        {
            if (ApplyWallDividing(w, w2, li) ||
                !ValidateDividingBody(w, w2))
            {
                DivideOneSegmentsByCorner(w2, lf, false);
                return;
            }

            bool bDivided = false;
            bool bCornerInside = false;
            bool bCornerInside2 = false;
            int dividedCount = 0;
            foreach (WallSegment s in lf)
            {
                bCornerInside = false;
                bCornerInside2 = false;

                // Each end may be covered by a different wall. Walls for which ApplyWallDividing
                // holds with w are ignored.
                foreach (BaseWall w1 in li)
                {
                    if (ApplyWallDividing(w, w1, li))
                        continue;

                    if (w1.TopViewEdgesIntersected.IsPointInside(s.p1, true, true) ||
                        w1.TopViewEdges.IsPointInside(s.p1, true, true))
                        bCornerInside = true;

                    if (w1.TopViewEdgesIntersected.IsPointInside(s.p2, true, true) ||
                        w1.TopViewEdges.IsPointInside(s.p2, true, true))
                        bCornerInside2 = true;
                }

                if (bCornerInside && bCornerInside2)
                {
                    // Front and rear segments are flagged whenever both of their ends are covered.
                    if (s.WallSide.Location == WallFaceLocation.Front ||
                        s.WallSide.Location == WallFaceLocation.Rear)
                    {
                        s.Divided = true;
                        bDivided = true;
                        dividedCount++;
                    }
                    else
                    {
                        // Other segments are flagged only while more than one segment of lf is
                        // still unflagged. With two covered side segments, the first is flagged (2
                        // - 0 > 1) and the second is kept (2 - 1 = 1).
                        if (lf.Count - dividedCount > 1)
                        {
                            s.Divided = true;
                            bDivided = true;
                            dividedCount++;
                        }
                    }
                }
            }

            if (bDivided)
                ProcessSharedWallSegments(lf);
        }


        #endregion

        #region Wall Intersection
        /// <summary>
        /// Two walls qualify for intersection only when their dormer, insertion and interim flags
        /// all match. Their wall types must also match, but only when neither is an insertion wall.
        /// </summary>
        private static bool ValidateWallIntersectionProps(BaseWall w1, BaseWall w2)
        {
            if (w1.IsDormerWall != w2.IsDormerWall)
                return false;

            if (w1.IsInsertionWall != w2.IsInsertionWall)
                return false;

            if (w1.IsInsertionWall == false && w2.IsInsertionWall == false)
            {
                if (w1.Props.WallType != w2.Props.WallType)
                    return false;
            }

            if (w1.IsInterim != w2.IsInterim)
                return false;

            return true;
        }

        /// <summary>
        /// Returns the direct location of w2 relative to w1. If there is none and the two
        /// intersected outlines are in the Inside relation, it returns the first location w1 has
        /// with any other wall of boll. Between is returned whenever both steps find nothing,
        /// including when the outlines are not in that relation.
        /// </summary>
        private static IntersectionLocation GetIntersectionLocation(BaseWall w1, BaseWall w2,
            BaseObjectCollList boll, bool bl)
        {
            IntersectionLocation ilocation = GetIntersectionLocationW1W2(w1, w2, bl);
            if (ilocation != IntersectionLocation.NoIntersection)
                return ilocation;

            #region Check inner areas of the foil
            if (Intersection2.RelationTwoPolygons(w1.TopViewEdgesIntersected,
                w2.TopViewEdgesIntersected) == Intersection2.PolyRelationType.Inside)
            {
                foreach (BaseWall w in boll)
                {
                    if (w == w1 || w == w2)
                        continue;

                    ilocation = WallIntersector.GetIntersectionLocation(w1, w);
                    if (ilocation != IntersectionLocation.NoIntersection)
                        return ilocation;
                }
            }
            #endregion

            return IntersectionLocation.Between;
        }

        /// <summary>
        /// Records, in both directions, w1's intersection with every other wall of boll whose
        /// location relative to w1 equals iloc. The reverse record uses the location of w1 as seen
        /// from w2 and is skipped when that is NoIntersection.
        /// </summary>
        private static void SetWallIntersection(BaseWall w1, BaseObjectCollList boll,
            bool bl, IntersectionLocation iloc)
        {
            foreach (BaseWall w2 in boll)
            {
                if (w1 == w2)
                    continue;

                IntersectionLocation iloc2 = GetIntersectionLocationW1W2(w1, w2, bl);
                if (iloc2 == iloc)
                {
                    w1.AddToIntersectedWalls(w2, iloc2);

                    iloc2 = GetIntersectionLocationW1W2(w2, w1, bl);
                    if (iloc2 != IntersectionLocation.NoIntersection)
                        w2.AddToIntersectedWalls(w1, iloc2);
                }
            }
        }

        /// <summary>
        /// Records every wall of boll that intersects w1, in both directions, and returns true when
        /// at least one record was added. When w2 also sees w1, that reverse location is passed to
        /// the four-argument overload, which links w2 with the other walls at the same location.
        /// That call always uses bl set to true, whatever bl was.
        /// </summary>
        private static bool SetWallIntersection(BaseWall w1, BaseObjectCollList boll,
            bool bl)
        {
            bool bRet = false;

            foreach (BaseWall w2 in boll)
            {
                IntersectionLocation iloc = GetIntersectionLocationW1W2(w1, w2, bl);
                if (iloc != IntersectionLocation.NoIntersection)
                {
                    bRet = true;
                    w1.AddToIntersectedWalls(w2, iloc);

                    iloc = GetIntersectionLocationW1W2(w2, w1, bl);
                    if (iloc != IntersectionLocation.NoIntersection)
                    {
                        bRet = true;
                        w2.AddToIntersectedWalls(w1, iloc);

                        SetWallIntersection(w2, boll, true, iloc);
                    }
                }
            }

            return bRet;
        }

        #endregion
    }
}
