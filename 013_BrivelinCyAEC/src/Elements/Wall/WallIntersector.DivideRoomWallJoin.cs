/*
 * Joins one end of a DivideRoomWall L to another wall P by rewriting the side segments of both
 * walls' top-view outlines in place. The end of L chosen by M gives a pivot point on L's centre
 * line. The end of P chosen by T decides what is tested: P's top corners and top edge for
 * Beginning, its bottom corners and bottom edge for End. When the pivot sits on a corner, the
 * meeting segments get endpoints on the pivot and are chained with LinksSegments. When it sits on
 * an edge, either a right-angle shortcut moves endpoints or a segment on one of P's sides is split
 * at the pivot.
 */
using System;
using Brivelin;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex;

namespace Brivelin.CyAEC.Elements.Wall
{
    /// <summary>
    /// This class can intersect walls.
    /// </summary>
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// L is the wall whose end is joined and M names that end; P is the wall it meets and T
        /// names P's end. True means segments were relinked. P's Left or Right segment list may be
        /// emptied or gain one segment.
        /// </summary>
        private static bool JoinDivideRoomWallEnd(BaseWall L, IntersectionLocation M, BaseWall P, IntersectionLocation T)
        {
            // Two DivideRoomWall instances are rejected here, before any segment is fetched.
            if (L is DivideRoomWall)
            {
                if (P is DivideRoomWall)
                    return false;
            }
            // pivot, L's two sides and whichever of P's four sides are needed are all filled per
            // case below. The P locals are reused between cases within one branch.
            Vector2 pivot = null;
            WallSegment LSide0Bottom = null;
            WallSegment LSide2Top = null;

            WallSegment PSide0Bottom = null;
            WallSegment PSide1Right = null;
            WallSegment PSide2Top = null;
            WallSegment PSide3Left = null;

            // The directions are later compared with NearEqual against P's two perpendiculars,
            // which selects the right-angle shortcuts.
            Vector2 LDirection = new Vector2(L.Direction);
            Vector2 PDirection = new Vector2(P.Direction);

            // Only a DivideRoomWall L is handled. Any other L, including when P is the
            // DivideRoomWall, falls through to the final return false.
            if (L is DivideRoomWall)
            {
                switch (M)
                {
                    case IntersectionLocation.Beginning:
                        // For the Beginning of L, the endpoint writes below put the start of L's
                        // bottom side and the end of L's top side on this pivot.
                        pivot = new Vector2(L.CenterLine.p1);
                        LSide0Bottom = GetWallSegment(L, TopViewEdgeNameList.Bottom, true);
                        LSide2Top = GetWallSegment(L, TopViewEdgeNameList.Top, false);
                        switch (T)
                        {
                            case IntersectionLocation.Beginning:
                                // The pivot is on P's TopRight corner. P's top side is made to end
                                // there and P's left side to start there, with L's sides slotted
                                // between them.
                                if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.TopRight]))
                                {
                                    PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, true);
                                    PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, false);
                                    if (PSide3Left != null && PSide2Top != null)
                                    {
                                        PSide2Top.p2.CopyValuesFrom(pivot);
                                        PSide3Left.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p1.CopyValuesFrom(pivot);
                                        LSide2Top.p2.CopyValuesFrom(pivot);
                                        // In each pair, the first argument is the segment whose
                                        // end was set to the pivot and the second the one whose
                                        // start was, so the chain runs from P's top into L's
                                        // bottom and from L's top into P's left.
                                        LinksSegments(PSide2Top, LSide0Bottom);
                                        LinksSegments(LSide2Top, PSide3Left);
                                        return true;
                                    }
                                }
                                else if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.TopLeft]))
                                {
                                    // L runs along P's Perpendiculared direction. In that case P's
                                    // left face is dropped and L is attached straight to P's top
                                    // and bottom, with no endpoint set to the pivot.
                                    if (LDirection.NearEqual(PDirection.Perpendiculared()))
                                    {
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, true);
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, false);
                                        if (PSide0Bottom != null && PSide2Top != null)
                                        {
                                            // Every segment on P's left side is removed. L's
                                            // bottom then starts where P's top ends, and P's
                                            // bottom is chained after L's top.
                                            P.WallSides[TopViewEdgeNameList.Left].Segments.Clear();
                                            LSide0Bottom.p1.CopyValuesFrom(PSide2Top.p2);
                                            LinksSegments(PSide2Top, LSide0Bottom);
                                            LinksSegments(LSide2Top, PSide0Bottom);
                                            return true;
                                        }
                                    }
                                    // Otherwise P's left side ends and its bottom starts at the
                                    // pivot, and L's sides are chained between them.
                                    PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, true);
                                    PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, false);
                                    if (PSide0Bottom != null && PSide3Left != null)
                                    {
                                        PSide3Left.p2.CopyValuesFrom(pivot);
                                        PSide0Bottom.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p1.CopyValuesFrom(pivot);
                                        LSide2Top.p2.CopyValuesFrom(pivot);
                                        LinksSegments(PSide3Left, LSide0Bottom);
                                        LinksSegments(LSide2Top, PSide0Bottom);
                                        return true;
                                    }
                                }
                                else if (pivot.OnLineSegment(P.TopViewEdgesIntersected[TopViewEdgeNameList.TopRight], P.TopViewEdgesIntersected[TopViewEdgeNameList.TopLeft]))
                                {
                                    // Right angle along Perpendiculared. L's bottom starts where
                                    // P's top ends, and P's left starts where L's top ends. Both
                                    // pairs are chained without splitting anything.
                                    if (LDirection.NearEqual(PDirection.Perpendiculared()))
                                    {
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, false);
                                        PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, true);
                                        if (PSide2Top != null && PSide3Left != null)
                                        {
                                            LSide0Bottom.p1.CopyValuesFrom(PSide2Top.p2);
                                            PSide3Left.p1.CopyValuesFrom(LSide2Top.p2);
                                            LinksSegments(PSide2Top, LSide0Bottom);
                                            LinksSegments(LSide2Top, PSide3Left);
                                            return true;
                                        }
                                    }
                                    // Right angle along PerpendicularedRight. L's top ends where
                                    // P's bottom starts, and P's left ends where L's bottom
                                    // starts.
                                    if (LDirection.NearEqual(PDirection.PerpendicularedRight()))
                                    {
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, true);
                                        PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, true);
                                        if (PSide0Bottom != null && PSide3Left != null)
                                        {
                                            LSide2Top.p2.CopyValuesFrom(PSide0Bottom.p1);
                                            PSide3Left.p2.CopyValuesFrom(LSide0Bottom.p1);
                                            LinksSegments(PSide3Left, LSide0Bottom);
                                            LinksSegments(LSide2Top, PSide0Bottom);
                                            return true;
                                        }
                                    }
                                    // PSide3Left may still hold a segment fetched by a shortcut
                                    // whose null check failed. Clearing it lets only the search
                                    // below decide the split.
                                    PSide3Left = null;
                                    // insertIndex is one past the first left-side segment holding
                                    // the pivot. With three segments and the pivot on index 1 it
                                    // becomes 2, so the new half sits right after the segment it
                                    // came from.
                                    int insertIndex = 0;
                                    for (int i = 0; i < P.WallSides[TopViewEdgeNameList.Left].Segments.Count; i++)
                                    {
                                        WallSegment seg = P.WallSides[TopViewEdgeNameList.Left].Segments[i];
                                        if (pivot.OnLineSegment(seg.p1, seg.p2, true))
                                        {
                                            PSide3Left = seg;
                                            insertIndex = i + 1;
                                            break;
                                        }
                                    }
                                    if (PSide3Left != null)
                                    {
                                        // The predecessor is read before PSide3Left is chained
                                        // again below.
                                        WallSegment beginning = PSide3Left.Previous;
                                        WallSegment tempSegment = new WallSegment(PSide3Left);
                                        // PSide3Left.Next is given to tempSegment before
                                        // PSide3Left is passed to LinksSegments with LSide0Bottom,
                                        // so the old successor stays chained to the second half.
                                        LinksSegments(tempSegment, PSide3Left.Next);
                                        // Example: a left segment from (0,0) to (0,4) with the
                                        // pivot at (0,1) ends at (0,1) afterwards, and tempSegment
                                        // starts at (0,1).
                                        PSide3Left.p2.CopyValuesFrom(pivot);
                                        tempSegment.p1.CopyValuesFrom(pivot);
                                        P.WallSides[TopViewEdgeNameList.Left].Segments.Insert(insertIndex, tempSegment);
                                        // The first half leads into L's bottom and L's top leads
                                        // into tempSegment. The saved predecessor is then chained
                                        // back to the first half.
                                        LinksSegments(PSide3Left, LSide0Bottom);
                                        LinksSegments(LSide2Top, tempSegment);
                                        LinksSegments(beginning, PSide3Left);
                                        return true;
                                    }
                                }
                                // No match for this end of P ends at the final return false.
                                break;
                            // T is End. P's bottom corners and bottom edge are tested, and P's
                            // right side takes the part the left side plays in the Beginning case.
                            case IntersectionLocation.End:
                                // The pivot is on P's BottomRight corner. P's bottom ends and P's
                                // right starts there, with L's sides chained between them.
                                if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomRight]))
                                {
                                    PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, false);
                                    PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, true);
                                    if (PSide0Bottom != null && PSide1Right != null)
                                    {
                                        PSide0Bottom.p2.CopyValuesFrom(pivot);
                                        PSide1Right.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p1.CopyValuesFrom(pivot);
                                        LSide2Top.p2.CopyValuesFrom(pivot);
                                        LinksSegments(PSide0Bottom, LSide0Bottom);
                                        LinksSegments(LSide2Top, PSide1Right);
                                        return true;
                                    }
                                }
                                else if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomLeft]))
                                {
                                    // Right angle along PerpendicularedRight at the BottomLeft
                                    // corner. P's right face is emptied, and L's bottom starts
                                    // where P's bottom ends.
                                    if (LDirection.NearEqual(PDirection.PerpendicularedRight()))
                                    {
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, false);
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, true);
                                        if (PSide0Bottom != null && PSide2Top != null)
                                        {
                                            P.WallSides[TopViewEdgeNameList.Right].Segments.Clear();
                                            LSide0Bottom.p1.CopyValuesFrom(PSide0Bottom.p2);
                                            LinksSegments(LSide2Top, PSide2Top);
                                            LinksSegments(PSide0Bottom, LSide0Bottom);
                                            return true;
                                        }
                                    }
                                    // Otherwise P's right ends and P's top starts at the pivot.
                                    PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, false);
                                    PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, true);
                                    if (PSide1Right != null && PSide2Top != null)
                                    {
                                        PSide1Right.p2.CopyValuesFrom(pivot);
                                        PSide2Top.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p1.CopyValuesFrom(pivot);
                                        LSide2Top.p2.CopyValuesFrom(pivot);
                                        LinksSegments(PSide1Right, LSide0Bottom);
                                        LinksSegments(LSide2Top, PSide2Top);
                                        return true;
                                    }
                                }
                                else if (pivot.OnLineSegment(P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomRight], P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomLeft]))
                                {
                                    // Once this perpendicular adjustment has relinked the segments,
                                    // the method returns and the right-side split below is skipped.
                                    if (LDirection.NearEqual(PDirection.PerpendicularedRight()))
                                    {
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, false);
                                        PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, true);
                                        if (PSide0Bottom != null && PSide1Right != null)
                                        {
                                            // P's right starts where L's top ends, and L's bottom
                                            // starts where P's bottom ends.
                                            PSide1Right.p1.CopyValuesFrom(LSide2Top.p2);
                                            LSide0Bottom.p1.CopyValuesFrom(PSide0Bottom.p2);
                                            LinksSegments(PSide0Bottom, LSide0Bottom);
                                            LinksSegments(LSide2Top, PSide1Right);
                                            return true;
                                        }
                                    }
                                    // Same as above: once this adjustment has relinked, the
                                    // method returns without the split that follows.
                                    if (LDirection.NearEqual(PDirection.Perpendiculared()))
                                    {
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, true);
                                        PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, true);
                                        // Both PSide1Right and PSide2Top must be found for this
                                        // shortcut; if either is missing, the split below is
                                        // tried.
                                        if (PSide1Right != null)
                                        {
                                            if (PSide2Top != null)
                                            {
                                                PSide1Right.p2.CopyValuesFrom(LSide0Bottom.p1);
                                                LSide2Top.p2.CopyValuesFrom(PSide2Top.p1);
                                                LinksSegments(PSide1Right, LSide0Bottom);
                                                LinksSegments(LSide2Top,PSide2Top);
                                                return true;
                                            }
                                        }
                                    }
                                    // Cleared for the same reason as on the left side: a stale
                                    // segment from a failed shortcut must not be split.
                                    PSide1Right = null;
                                    int insertIndex = 0;
                                    for (int i = 0; i < P.WallSides[TopViewEdgeNameList.Right].Segments.Count; i++)
                                    {
                                        WallSegment seg = P.WallSides[TopViewEdgeNameList.Right].Segments[i];
                                        if (pivot.OnLineSegment(seg.p1, seg.p2, true))
                                        {
                                            PSide1Right = seg;
                                            insertIndex = i + 1;
                                            break;
                                        }
                                    }
                                    if (PSide1Right != null)
                                    {
                                        // The split matches the left-side split, applied to P's
                                        // Right list with the pivot on the bottom edge.
                                        WallSegment beginning = PSide1Right.Previous;
                                        WallSegment tempSegment = new WallSegment(PSide1Right);
                                        LinksSegments(tempSegment, PSide1Right.Next);
                                        PSide1Right.p2.CopyValuesFrom(pivot);
                                        tempSegment.p1.CopyValuesFrom(pivot);
                                        P.WallSides[TopViewEdgeNameList.Right].Segments.Insert(insertIndex, tempSegment);
                                        LinksSegments(PSide1Right, LSide0Bottom);
                                        LinksSegments(LSide2Top, tempSegment);
                                        LinksSegments(beginning, PSide1Right);
                                        return true;
                                    }
                                }
                                break;
                        }
                        break;
                    // For the End of L, the pivot is the end of the centre line. L's bottom side
                    // ends there and its top side starts there, so in every chained pair L's
                    // bottom comes first and L's top comes second.
                    case IntersectionLocation.End:
                        pivot = new Vector2(L.CenterLine.p2);
                        LSide0Bottom = GetWallSegment(L, TopViewEdgeNameList.Bottom, false);
                        LSide2Top = GetWallSegment(L, TopViewEdgeNameList.Top, true);
                        switch (T)
                        {
                            case IntersectionLocation.Beginning:
                                // The pivot is on P's TopLeft corner, tested before TopRight for
                                // this end of L.
                                if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.TopLeft]))
                                {
                                    // Right angle along PerpendicularedRight. P's left face is
                                    // emptied, and L's top starts where P's top ends.
                                    if (LDirection.NearEqual(PDirection.PerpendicularedRight()))
                                    {
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, true);
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, false);
                                        if (PSide0Bottom != null && PSide2Top != null)
                                        {
                                            P.WallSides[TopViewEdgeNameList.Left].Segments.Clear();
                                            LSide2Top.p1.CopyValuesFrom(PSide2Top.p2);
                                            LinksSegments(PSide2Top, LSide2Top);
                                            LinksSegments(LSide0Bottom, PSide0Bottom);
                                            return true;
                                        }
                                    }
                                    PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, true);
                                    PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, false);
                                    if (PSide0Bottom != null && PSide3Left != null)
                                    {
                                        // P's left ends and P's bottom starts at the pivot. L's
                                        // bottom leads into P's bottom, and P's left leads into
                                        // L's top.
                                        PSide3Left.p2.CopyValuesFrom(pivot);
                                        PSide0Bottom.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p2.CopyValuesFrom(pivot);
                                        LSide2Top.p1.CopyValuesFrom(pivot);
                                        LinksSegments(LSide0Bottom, PSide0Bottom);
                                        LinksSegments(PSide3Left, LSide2Top);
                                        return true;
                                    }
                                }
                                else if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.TopRight]))
                                {
                                    PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, false);
                                    PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, true);
                                    if (PSide2Top != null && PSide3Left != null)
                                    {
                                        PSide2Top.p2.CopyValuesFrom(pivot);
                                        PSide3Left.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p2.CopyValuesFrom(pivot);
                                        LSide2Top.p1.CopyValuesFrom(pivot);
                                        LinksSegments(LSide0Bottom, PSide3Left);
                                        LinksSegments(PSide2Top, LSide2Top);
                                        return true;
                                    }
                                }
                                else if (pivot.OnLineSegment(P.TopViewEdgesIntersected[TopViewEdgeNameList.TopRight], P.TopViewEdgesIntersected[TopViewEdgeNameList.TopLeft]))
                                {
                                    // Right angle along PerpendicularedRight. P's left starts
                                    // where L's bottom ends, and L's top starts where P's top
                                    // ends.
                                    if (LDirection.NearEqual(PDirection.PerpendicularedRight()))
                                    {
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, false);
                                        PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, true);
                                        if (PSide2Top != null && PSide3Left != null)
                                        {
                                            PSide3Left.p1.CopyValuesFrom(LSide0Bottom.p2);
                                            LSide2Top.p1.CopyValuesFrom(PSide2Top.p2);
                                            LinksSegments(LSide0Bottom, PSide3Left);
                                            LinksSegments(PSide2Top, LSide2Top);
                                            return true;
                                        }
                                    }
                                    // Right angle along Perpendiculared. P's left ends where L's
                                    // top starts, and L's bottom ends where P's bottom starts.
                                    if (LDirection.NearEqual(PDirection.Perpendiculared()))
                                    {
                                        PSide3Left = GetWallSegment(P, TopViewEdgeNameList.Left, true);
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, true);
                                        if (PSide3Left != null && PSide0Bottom != null)
                                        {
                                            PSide3Left.p2.CopyValuesFrom(LSide2Top.p1);
                                            LSide0Bottom.p2.CopyValuesFrom(PSide0Bottom.p1);
                                            LinksSegments(PSide3Left, LSide2Top);
                                            LinksSegments(LSide0Bottom, PSide0Bottom);
                                            return true;
                                        }
                                    }
                                    // If L's bottom is already followed by a segment of P's Left
                                    // list and L's top already preceded by one, the join counts as
                                    // in place. True is returned with nothing changed, so no
                                    // second split is made at the same pivot.
                                    WallSegment PSide2TopNext = LSide0Bottom.Next;
                                    WallSegment PSide0BottomPrevious = LSide2Top.Previous;
                                    if (PSide2TopNext != null)
                                    {
                                        if (P.WallSides[TopViewEdgeNameList.Left].Segments.Contains(PSide2TopNext))
                                        {
                                            if (PSide0BottomPrevious != null)
                                            {
                                                if (P.WallSides[TopViewEdgeNameList.Left].Segments.Contains(PSide0BottomPrevious))
                                                {
                                                    return true;
                                                }
                                            }
                                        }
                                    }
                                    // The search and split match the Beginning case, except that
                                    // the first half now leads into L's top and L's bottom leads
                                    // into tempSegment.
                                    PSide3Left = null;
                                    int insertIndex = 0;
                                    for (int i = 0; i < P.WallSides[TopViewEdgeNameList.Left].Segments.Count; i++)
                                    {
                                        WallSegment seg = P.WallSides[TopViewEdgeNameList.Left].Segments[i];
                                        if (pivot.OnLineSegment(seg.p1, seg.p2, true))
                                        {
                                            PSide3Left = seg;
                                            insertIndex = i + 1;
                                            break;
                                        }
                                    }
                                    if (PSide3Left != null)
                                    {
                                        WallSegment beginning = PSide3Left.Previous;
                                        WallSegment tempSegment = new WallSegment(PSide3Left);
                                        LinksSegments(tempSegment, PSide3Left.Next);
                                        PSide3Left.p2.CopyValuesFrom(pivot);
                                        tempSegment.p1.CopyValuesFrom(pivot);
                                        P.WallSides[TopViewEdgeNameList.Left].Segments.Insert(insertIndex, tempSegment);
                                        LinksSegments(PSide3Left, LSide2Top);
                                        LinksSegments(LSide0Bottom, tempSegment);
                                        LinksSegments(beginning, PSide3Left);
                                        return true;
                                    }
                                }
                                break;
                            // Both walls meet at their End points. P's bottom corners and bottom
                            // edge are tested, and P's right side is split if needed.
                            case IntersectionLocation.End:
                                if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomLeft]))
                                {
                                    // Right angle along Perpendiculared at the BottomLeft corner.
                                    // P's right face is emptied, and L's top starts where P's
                                    // bottom ends.
                                    if (LDirection.NearEqual(PDirection.Perpendiculared()))
                                    {
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, false);
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, true);
                                        if (PSide0Bottom != null && PSide2Top != null)
                                        {
                                            P.WallSides[TopViewEdgeNameList.Right].Segments.Clear();
                                            LSide2Top.p1.CopyValuesFrom(PSide0Bottom.p2);
                                            LinksSegments(PSide0Bottom, LSide2Top);
                                            LinksSegments(LSide0Bottom, PSide2Top);
                                            return true;
                                        }
                                    }
                                    // Otherwise P's right ends and P's top starts at the pivot.
                                    // L's bottom leads into P's top, and P's right leads into L's
                                    // top.
                                    PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, false);
                                    PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, true);
                                    if (PSide1Right != null && PSide2Top != null)
                                    {
                                        PSide1Right.p2.CopyValuesFrom(pivot);
                                        PSide2Top.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p2.CopyValuesFrom(pivot);
                                        LSide2Top.p1.CopyValuesFrom(pivot);
                                        LinksSegments(LSide0Bottom, PSide2Top);
                                        LinksSegments(PSide1Right, LSide2Top);
                                        return true;
                                    }
                                }
                                else if (pivot.NearEqual(P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomRight]))
                                {
                                    PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, false);
                                    PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, true);
                                    if (PSide0Bottom != null && PSide1Right != null)
                                    {
                                        PSide0Bottom.p2.CopyValuesFrom(pivot);
                                        PSide1Right.p1.CopyValuesFrom(pivot);
                                        LSide0Bottom.p2.CopyValuesFrom(pivot);
                                        LSide2Top.p1.CopyValuesFrom(pivot);
                                        LinksSegments(LSide0Bottom, PSide1Right);
                                        LinksSegments(PSide0Bottom, LSide2Top);
                                        return true;
                                    }
                                }
                                else if (pivot.OnLineSegment(P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomRight], P.TopViewEdgesIntersected[TopViewEdgeNameList.BottomLeft]))
                                {
                                    // Right angle along Perpendiculared. P's right starts where
                                    // L's bottom ends, and L's top starts where P's bottom ends.
                                    if (LDirection.NearEqual(PDirection.Perpendiculared()))
                                    {
                                        PSide0Bottom = GetWallSegment(P, TopViewEdgeNameList.Bottom, false);
                                        PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, true);
                                        if (PSide0Bottom != null && PSide1Right != null)
                                        {
                                            PSide1Right.p1.CopyValuesFrom(LSide0Bottom.p2);
                                            LSide2Top.p1.CopyValuesFrom(PSide0Bottom.p2);
                                            LinksSegments(PSide0Bottom, LSide2Top);
                                            LinksSegments(LSide0Bottom, PSide1Right);
                                            return true;
                                        }
                                    }
                                    // Right angle along PerpendicularedRight. P's right ends where
                                    // L's top starts, and L's bottom ends where P's top starts.
                                    if (LDirection.NearEqual(PDirection.PerpendicularedRight()))
                                    {
                                        PSide1Right = GetWallSegment(P, TopViewEdgeNameList.Right, true);
                                        PSide2Top = GetWallSegment(P, TopViewEdgeNameList.Top, true);
                                        if (PSide1Right != null && PSide2Top != null)
                                        {
                                            PSide1Right.p2.CopyValuesFrom(LSide2Top.p1);
                                            LSide0Bottom.p2.CopyValuesFrom(PSide2Top.p1);
                                            LinksSegments(PSide1Right, LSide2Top);
                                            LinksSegments(LSide0Bottom, PSide2Top);
                                            return true;
                                        }
                                    }
                                    // PSide1Right is cleared so that only the search result is
                                    // split.
                                    PSide1Right = null;
                                    int insertIndex = 0;
                                    for (int i = 0; i < P.WallSides[TopViewEdgeNameList.Right].Segments.Count; i++)
                                    {
                                        WallSegment seg = P.WallSides[TopViewEdgeNameList.Right].Segments[i];
                                        if (pivot.OnLineSegment(seg.p1, seg.p2, true))
                                        {
                                            PSide1Right = seg;
                                            insertIndex = i + 1;
                                            break;
                                        }
                                    }
                                    if (PSide1Right != null)
                                    {
                                        // The predecessor and successor are read before
                                        // PSide1Right is chained to L's top. tempSegment then
                                        // receives L's bottom as its predecessor.
                                        WallSegment beginning = PSide1Right.Previous;
                                        WallSegment tempSegment = new WallSegment(PSide1Right);
                                        LinksSegments(tempSegment, PSide1Right.Next);
                                        PSide1Right.p2.CopyValuesFrom(pivot);
                                        tempSegment.p1.CopyValuesFrom(pivot);
                                        P.WallSides[TopViewEdgeNameList.Right].Segments.Insert(insertIndex, tempSegment);
                                        LinksSegments(PSide1Right, LSide2Top);
                                        LinksSegments(LSide0Bottom, tempSegment);
                                        LinksSegments(beginning, PSide1Right);
                                        return true;
                                    }
                                }
                                break;
                        }
                        break;
                }
            }
            // This is reached when no corner, face or segment of P contains the pivot, or when a
            // required side segment is missing. No endpoint has been moved when it is reached.
            return false;
        }
    }
}
