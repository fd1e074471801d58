/*
 * Joins two walls whose ends meet, so that their side segments run on from one wall to the other.
 * CheckEndsToEnds first asks CheckEndWithEnd, in both orders, which end of each wall touches the
 * other. It then takes one of two paths. For walls of near-equal thickness, both end corners must
 * coincide. For unequal thicknesses, the walls must be parallel and either share one face or have
 * one wall's end face lie within the other's. Each match links side segments with ConnectSegments,
 * may move cap endpoints, and clears or splits the cap side lists at the joint, all in place.
 */
using Infragistics.Win;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements.Roof;

namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
    {
        /// <summary>
        /// Returns true after joining the two walls at one pair of ends, and false when no pattern
        /// fits. Every branch that changes a segment list ends in return true, so a false result
        /// leaves the lists untouched here. Corners 0 and 3 of TopViewEdges are compared at a
        /// wall's Beginning, and corners 1 and 2 at its End. Side lists 3 and 1 are the ones
        /// cleared or split at those ends. Sides 0 and 2 hold the runs linked across the joint.
        /// </summary>
        private static bool CheckEndsToEnds(BaseWall b0, 
                                         BaseWall b1)
        {
            // xyl0 is the location CheckEndWithEnd reports for the pair in the order (b0, b1). The
            // switches below read it as the end of b0 at the joint, since each case uses b0's
            // corners for that end.
            IntersectionLocation xyl0 = CheckEndWithEnd(b0, b1);
            // The same query with the walls swapped gives the matching location for b1. Both must
            // be Beginning or End for any join to happen.
            IntersectionLocation xyl1 = CheckEndWithEnd(b1, b0);
            // Near-equal thickness takes the strict path, where both corner pairs must coincide.
            // Any other thickness pair falls to the parallel and containment tests in the else
            // branch.
            if (Brivelin.CyMath.Util.NearEqual(b0.Thickness, b1.Thickness))
            {
                // Outer switch on b0's end and inner switch on b1's end give four combinations.
                // Each combination has its own corner pairing and its own side indices.
                switch (xyl0)
                {
                    case IntersectionLocation.Beginning:
                        switch (xyl1)
                        {
                            // Both walls meet at their beginnings.
                            case IntersectionLocation.Beginning:
                                // The corners pair crosswise here, 0 with 3 and 3 with 0, because
                                // each wall's corner 0 lands on the other's corner 3. Both pairs
                                // must match, or nothing is joined.
                                if (b0.TopViewEdges[0].NearEqual(b1.TopViewEdges[3]) &&
                                        b0.TopViewEdges[3].NearEqual(b1.TopViewEdges[0]))
                                {
                                    WallSegment ws0;
                                    WallSegment ws1;
                                    // At a Beginning, side 0 is entered at index 0 and side 2 at
                                    // its last index. That is why these two lookups use opposite
                                    // ends of their lists.
                                    ws0 = b0.WallSides[0].Segments[0];
                                    ws1 = b1.WallSides[2].Segments[b1.WallSides[2].Segments.Count - 1];
                                    // b1's last side-2 segment is passed before b0's first side-0
                                    // segment. The argument order differs from the next call,
                                    // which passes b0's piece first.
                                    ConnectSegments(ws1, ws0);
                                    ws0 = b0.WallSides[2].Segments[b0.WallSides[2].Segments.Count - 1];
                                    ws1 = b1.WallSides[0].Segments[0];
                                    // The second link closes the other face, with b0's side-2 run
                                    // leading into b1's side-0 run.
                                    ConnectSegments(ws0, ws1);
                                    // Both beginning caps now lie inside the joined outline, so
                                    // their segment lists are emptied. Side 3 is the cap side of
                                    // each wall here.
                                    b0.WallSides[3].Segments.Clear();
                                    b1.WallSides[3].Segments.Clear();
                                    return true;
                                }
                                else
                                {
                                    // A corner mismatch breaks out of both switches and reaches
                                    // return false, with nothing changed.
                                    break;
                                }
                            // b0's beginning meets b1's end, so the walls continue in the same
                            // sense.
                            case IntersectionLocation.End:
                                // Here corners pair straight through, 0 with 1 and 3 with 2,
                                // because b1's end corners 1 and 2 meet b0's beginning corners.
                                if (b0.TopViewEdges[0].NearEqual(b1.TopViewEdges[1]) &&
                                        b0.TopViewEdges[3].NearEqual(b1.TopViewEdges[2]))
                                {
                                    WallSegment ws0;
                                    WallSegment ws1;
                                    ws0 = b0.WallSides[0].Segments[0];
                                    // At b1's end, side 0 is taken at its last index. Side 0
                                    // therefore continues from b1 into b0 on the same face.
                                    ws1 = b1.WallSides[0].Segments[b1.WallSides[0].Segments.Count - 1];
                                    ConnectSegments(ws1, ws0);
                                    ws0 = b0.WallSides[2].Segments[b0.WallSides[2].Segments.Count - 1];
                                    // b1's side 2 is entered at index 0 at its end, the mirror of
                                    // b0's side 2 at its beginning.
                                    ws1 = b1.WallSides[2].Segments[0];
                                    ConnectSegments(ws0, ws1);
                                    b0.WallSides[3].Segments.Clear();
                                    // Side 1 is b1's cap at its end, and side 3 is b0's cap at its
                                    // beginning. Both are cleared.
                                    b1.WallSides[1].Segments.Clear();
                                    return true;
                                }
                                else
                                {
                                    break;
                                }
                            default:
                                break;
                        }
                        break;
                    // b0's end is at the joint, so b0's corners 1 and 2 are compared from here on.
                    case IntersectionLocation.End:
                        switch (xyl1)
                        {
                            case IntersectionLocation.Beginning:
                                // b0's end corners 1 and 2 meet b1's beginning corners 0 and 3, in
                                // straight order.
                                if (b0.TopViewEdges[1].NearEqual(b1.TopViewEdges[0]) &&
                                        b0.TopViewEdges[2].NearEqual(b1.TopViewEdges[3]))
                                {
                                    WallSegment ws0;
                                    WallSegment ws1;
                                    // At b0's end, side 2 is taken at index 0 and side 0 at its
                                    // last index. This is the reverse of a Beginning, so the
                                    // segment runs on both faces keep their order across the
                                    // joint.
                                    ws0 = b0.WallSides[2].Segments[0];
                                    ws1 = b1.WallSides[2].Segments[b1.WallSides[2].Segments.Count - 1];
                                    ConnectSegments(ws1, ws0);
                                    ws0 = b0.WallSides[0].Segments[b0.WallSides[0].Segments.Count - 1];
                                    ws1 = b1.WallSides[0].Segments[0];
                                    // b0's side-0 run leads into b1's side-0 run, so this face
                                    // continues from one wall to the next.
                                    ConnectSegments(ws0, ws1);
                                    // b0's end cap (side 1) and b1's beginning cap (side 3) lie
                                    // inside the joint and are emptied.
                                    b0.WallSides[1].Segments.Clear();
                                    b1.WallSides[3].Segments.Clear();
                                    return true;
                                }
                                else
                                {
                                    break;
                                }
                            // Both walls end at the joint and face each other, so the corners pair
                            // crosswise again.
                            case IntersectionLocation.End:
                                // Corner 1 of b0 must match corner 2 of b1, and corner 2 of b0
                                // must match corner 1 of b1.
                                if (b0.TopViewEdges[1].NearEqual(b1.TopViewEdges[2]) &&
                                        b0.TopViewEdges[2].NearEqual(b1.TopViewEdges[1]))
                                {
                                    WallSegment ws0;
                                    WallSegment ws1;
                                    ws0 = b0.WallSides[2].Segments[0];
                                    // b1's side 0 at its end is paired with b0's side 2 at its
                                    // end. Across the joint, each wall's side 0 continues into the
                                    // other's side 2.
                                    ws1 = b1.WallSides[0].Segments[b1.WallSides[0].Segments.Count - 1];
                                    ConnectSegments(ws1, ws0);
                                    ws0 = b0.WallSides[0].Segments[b0.WallSides[0].Segments.Count - 1];
                                    ws1 = b1.WallSides[2].Segments[0];
                                    ConnectSegments(ws0, ws1);
                                    // Both end caps are side 1 and are cleared.
                                    b0.WallSides[1].Segments.Clear();
                                    b1.WallSides[1].Segments.Clear();
                                    return true;
                                }
                                else
                                {
                                    break;
                                }
                            default:
                                break;
                        }
                        break;
                    // Any location other than Beginning or End joins nothing and leads to return
                    // false.
                    default:
                        break;
                }
            }
            else
            {
                // With unequal thicknesses the walls must still be parallel, either way round,
                // within the tolerance Tolerance. Otherwise nothing is joined.
                if (b0.Direction.NearEqual(b1.Direction, Tolerance) ||
                    b0.Direction.NearEqual(b1.Direction.Inverted(), Tolerance))
                {
                    // The same four end combinations are tested here. Each first tries a shared
                    // face (one corner pair coincides, the other does not), then containment of
                    // one end face within the other.
                    switch (xyl0)
                    {
                        case IntersectionLocation.Beginning:
                            switch (xyl1)
                            {
                                // Both walls meet at their beginnings, with corners 0 and 3 on
                                // each side of the joint.
                                case IntersectionLocation.Beginning:
                                    // First shared-face test: b0's corner 0 sits on b1's corner 3,
                                    // so the faces through those corners are flush.
                                    if (b0.TopViewEdges[0].NearEqual(b1.TopViewEdges[3]))
                                    {
                                        // The opposite pair must differ. If both pairs coincided,
                                        // this test fails and control moves on to the later tests.
                                        if (!b0.TopViewEdges[3].NearEqual(b1.TopViewEdges[0]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            ws0 = b0.WallSides[0].Segments[0];
                                            ws1 = b1.WallSides[2].Segments[b1.WallSides[2].Segments.Count - 1];
                                            // The flush faces are linked as in the equal-thickness
                                            // case. Only the other face needs adjusting.
                                            ConnectSegments(ws1, ws0);
                                            // The thinner wall loses its cap, and the thicker wall
                                            // keeps a trimmed cap covering the step. With
                                            // thicknesses 0.2 and 0.3, b0 is thinner, so b0's side
                                            // 3 is cleared and b1's cap is kept.
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[2].Segments[b0.WallSides[2].Segments.Count - 1];
                                                ws1 = b1.WallSides[3].Segments[0];
                                                // The start of b1's first cap segment is moved onto
                                                // the end point of b0's last side-2 segment. The
                                                // move happens before linking, so the two segments
                                                // then meet at one point.
                                                ws1.p1.CopyValuesFrom(ws0.p2);
                                                ConnectSegments(ws0, ws1);
                                                b0.WallSides[3].Segments.Clear();
                                            }
                                            else
                                            {
                                                // Here b0 is not the thinner wall, so b0's first cap
                                                // segment is kept. Its end is pulled back to where
                                                // b1's side 0 begins.
                                                ws0 = b0.WallSides[3].Segments[0];
                                                ws1 = b1.WallSides[0].Segments[0];
                                                ws0.p2.CopyValuesFrom(ws1.p1);
                                                ConnectSegments(ws0, ws1);
                                                // b1 is the thinner wall in this branch, so its cap
                                                // at the joint is removed.
                                                b1.WallSides[3].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // Second shared-face test: this time the faces through b0's
                                    // corner 3 and b1's corner 0 are flush.
                                    if (b0.TopViewEdges[3].NearEqual(b1.TopViewEdges[0]))
                                    {
                                        if (!b0.TopViewEdges[0].NearEqual(b1.TopViewEdges[3]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            ws0 = b0.WallSides[2].Segments[b0.WallSides[2].Segments.Count - 1];
                                            ws1 = b1.WallSides[0].Segments[0];
                                            // The flush faces here are b0's side 2 and b1's side
                                            // 0, linked in that order.
                                            ConnectSegments(ws0, ws1);
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[0].Segments[0];
                                                ws1 = b1.WallSides[3].Segments[0];
                                                // The end of b1's first cap segment is moved to the
                                                // start of b0's first side-0 segment. The cap piece
                                                // then leads straight into b0's side 0.
                                                ws1.p2.CopyValuesFrom(ws0.p1);
                                                ConnectSegments(ws1, ws0);
                                                b0.WallSides[3].Segments.Clear();
                                            }
                                            else
                                            {
                                                ws0 = b0.WallSides[3].Segments[0];
                                                ws1 = b1.WallSides[2].Segments[b1.WallSides[2].Segments.Count - 1];
                                                // The start of b0's cap is moved to the end of b1's
                                                // last side-2 segment, then linked after it.
                                                ws0.p1.CopyValuesFrom(ws1.p2);
                                                ConnectSegments(ws1, ws0);
                                                b1.WallSides[3].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // Containment test: both corners of b0's beginning lie on b1's
                                    // beginning face, so b0 fits within b1's end. The false
                                    // argument to OnLineSegment is passed as it stands.
                                    if (b0.TopViewEdges[0].OnLineSegment(b1.TopViewEdges[0], b1.TopViewEdges[3], false))
                                    {
                                        if (b0.TopViewEdges[3].OnLineSegment(b1.TopViewEdges[0], b1.TopViewEdges[3], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s2;
                                            WallSegment s3;
                                            WallSegment s5;
                                            // s0 and s2 are b0's runs at the joint, taken from
                                            // side 0 with true and side 2 with false. s3 and s5
                                            // come from b1's cap side 3, with true and false.
                                            s0 = GetSegment(b0, 0, true);
                                            s2 = GetSegment(b0, 2, false);
                                            s3 = GetSegment(b1, 3, true);
                                            s5 = GetSegment(b1, 3, false);
                                            // The cap must become two separate pieces, one on each
                                            // side of b0. When the false lookup gives null or the
                                            // same segment as the true lookup, a copy of s3 is
                                            // made to act as the second piece.
                                            if (s5 == null ||
                                                    (object)s5 == (object)s3)
                                            {
                                                s5 = new WallSegment(s3);
                                                added = true;
                                            }
                                            // The first cap piece now ends where b0's side 0
                                            // starts and is linked to it. This gives the stretch
                                            // of b1's cap on that side of b0.
                                            s3.p2.CopyValuesFrom(s0.p1);
                                            ConnectSegments(s3, s0);
                                            // The second cap piece now starts where b0's side 2
                                            // ends, covering b1's cap on the far side of b0. The
                                            // part of the cap between the two pieces is now
                                            // covered by b0.
                                            s5.p1.CopyValuesFrom(s2.p2);
                                            ConnectSegments(s2, s5);
                                            // b0's own cap is entirely inside b1's end and is
                                            // emptied.
                                            b0.WallSides[3].Segments.Clear();
                                            // A copied piece is added to the end of b1's cap list
                                            // only after it has been positioned and linked, so the
                                            // list holds both pieces.
                                            if (added)
                                            {
                                                b1.WallSides[3].Segments.Add(s5);
                                            }
                                            return true;
                                        }
                                    }
                                    // Reverse containment: both of b1's beginning corners lie on
                                    // b0's beginning face, so b1 is the smaller wall and b0's cap
                                    // is split instead.
                                    if (b1.TopViewEdges[0].OnLineSegment(b0.TopViewEdges[0], b0.TopViewEdges[3], false))
                                    {
                                        if (b1.TopViewEdges[3].OnLineSegment(b0.TopViewEdges[0], b0.TopViewEdges[3], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s1;
                                            WallSegment s2;
                                            WallSegment s4;
                                            // For b0's cap side 3, s0 comes from the false lookup
                                            // and s1 from the true lookup. These are the two
                                            // pieces to be placed around b1.
                                            s0 = GetSegment(b0, 3, false);
                                            s1 = GetSegment(b0, 3, true);
                                            // When the true lookup gives null or the same segment
                                            // as s0, a copy of s0 becomes the second piece.
                                            if (s1 == null ||
                                                    (object)s1 == (object)s0)
                                            {
                                                s1 = new WallSegment(s0);
                                                // The copy is linked after s0's current predecessor
                                                // before s0 is relinked below. This keeps the chain
                                                // leading into b0's cap.
                                                ConnectSegments(s0.Previous, s1);
                                                added = true;
                                            }
                                            s2 = GetSegment(b1, 2, false);
                                            s4 = GetSegment(b1, 0, true);
                                            // s0 now starts at the end of b1's last side-2 segment
                                            // and follows it.
                                            s0.p1.CopyValuesFrom(s2.p2);
                                            ConnectSegments(s2, s0);
                                            // s1 now ends at the start of b1's first side-0
                                            // segment and leads into it. This closes the outline
                                            // on the other side of b1.
                                            s1.p2.CopyValuesFrom(s4.p1);
                                            ConnectSegments(s1, s4);
                                            // b1's cap lies within b0's end face and is emptied.
                                            b1.WallSides[3].Segments.Clear();
                                            if (added)
                                            {
                                                // A copied piece goes to the front of b0's cap list,
                                                // the position a true lookup is paired with
                                                // throughout this method.
                                                b0.WallSides[3].Segments.Insert(0, s1);
                                            }
                                            return true;
                                        }
                                    }
                                    // No shared face and no containment: nothing is joined for
                                    // this combination.
                                    break;
                                // b0's beginning meets b1's end. b1's end corners 1 and 2 and its
                                // cap side 1 replace corners 0 and 3 and side 3.
                                case IntersectionLocation.End:
                                    // First shared-face test for this combination: b0's corner 0
                                    // on b1's corner 1.
                                    if (b0.TopViewEdges[0].NearEqual(b1.TopViewEdges[1]))
                                    {
                                        if (!b0.TopViewEdges[3].NearEqual(b1.TopViewEdges[2]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            ws0 = b0.WallSides[0].Segments[0];
                                            // At b1's end, side 0 is taken at its last index, so
                                            // that run leads into b0's side 0 on the shared face.
                                            ws1 = b1.WallSides[0].Segments[b1.WallSides[0].Segments.Count - 1];
                                            ConnectSegments(ws1, ws0);
                                            // The thinner wall's cap is dropped. The thicker wall
                                            // keeps a cap trimmed to the step, as in the
                                            // beginning-to-beginning case.
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[2].Segments[b0.WallSides[2].Segments.Count - 1];
                                                ws1 = b1.WallSides[1].Segments[0];
                                                // b1's end cap now starts where b0's side 2 ends.
                                                ws1.p1.CopyValuesFrom(ws0.p2);
                                                ConnectSegments(ws0, ws1);
                                                b0.WallSides[3].Segments.Clear();
                                            }
                                            else
                                            {
                                                ws0 = b0.WallSides[3].Segments[0];
                                                ws1 = b1.WallSides[2].Segments[0];
                                                // b0's cap now ends where b1's side 2 begins at b1's
                                                // end.
                                                ws0.p2.CopyValuesFrom(ws1.p1);
                                                ConnectSegments(ws0, ws1);
                                                b1.WallSides[1].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // Second shared-face test: b0's corner 3 on b1's corner 2, the
                                    // face through side 2 of both walls.
                                    if (b0.TopViewEdges[3].NearEqual(b1.TopViewEdges[2]))
                                    {
                                        if (!b0.TopViewEdges[0].NearEqual(b1.TopViewEdges[1]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            ws0 = b0.WallSides[2].Segments[b0.WallSides[2].Segments.Count - 1];
                                            ws1 = b1.WallSides[2].Segments[0];
                                            // b0's side-2 run leads into b1's side-2 run on the
                                            // shared face.
                                            ConnectSegments(ws0, ws1);
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[0].Segments[0];
                                                ws1 = b1.WallSides[1].Segments[0];
                                                // b1's end cap now ends where b0's side 0 starts.
                                                ws1.p2.CopyValuesFrom(ws0.p1);
                                                ConnectSegments(ws1, ws0);
                                                b0.WallSides[3].Segments.Clear();
                                            }
                                            else
                                            {
                                                ws0 = b0.WallSides[3].Segments[0];
                                                ws1 = b1.WallSides[0].Segments[b1.WallSides[0].Segments.Count - 1];
                                                // b0's cap now starts where b1's side-0 run ends.
                                                ws0.p1.CopyValuesFrom(ws1.p2);
                                                ConnectSegments(ws1, ws0);
                                                b1.WallSides[1].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // b0's beginning face lies within b1's end face, so b1's cap
                                    // side 1 is split around b0.
                                    if (b0.TopViewEdges[0].OnLineSegment(b1.TopViewEdges[1], b1.TopViewEdges[2], false))
                                    {
                                        if (b0.TopViewEdges[3].OnLineSegment(b1.TopViewEdges[1], b1.TopViewEdges[2], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s2;
                                            WallSegment s3;
                                            WallSegment s5;
                                            s0 = GetSegment(b0, 0, true);
                                            s2 = GetSegment(b0, 2, false);
                                            // The two pieces come from b1's end cap (side 1), not
                                            // side 3.
                                            s3 = GetSegment(b1, 1, true);
                                            s5 = GetSegment(b1, 1, false);
                                            // With a single piece available, a copy of s3 is made
                                            // so the cap can become two pieces.
                                            if (s5 == null ||
                                                    (object)s5 == (object)s3)
                                            {
                                                s5 = new WallSegment(s3);
                                                added = true;
                                            }
                                            // The first piece ends at b0's side-0 start, and the
                                            // second begins at b0's side-2 end.
                                            s3.p2.CopyValuesFrom(s0.p1);
                                            ConnectSegments(s3, s0);
                                            s5.p1.CopyValuesFrom(s2.p2);
                                            ConnectSegments(s2, s5);
                                            // b0's beginning cap is emptied, and any copy is
                                            // appended to b1's side 1.
                                            b0.WallSides[3].Segments.Clear();
                                            if (added)
                                            {
                                                b1.WallSides[1].Segments.Add(s5);
                                            }
                                            return true;
                                        }
                                    }
                                    // b1's end face lies within b0's beginning face. Corner 3 of
                                    // b0 is passed before corner 0 here, while the other
                                    // containment tests pass the lower index first.
                                    if (b1.TopViewEdges[1].OnLineSegment(b0.TopViewEdges[3], b0.TopViewEdges[0], false))
                                    {
                                        if (b1.TopViewEdges[2].OnLineSegment(b0.TopViewEdges[3], b0.TopViewEdges[0], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s4;
                                            WallSegment s6;
                                            WallSegment s7;
                                            // b0's beginning cap side 3 supplies the two pieces:
                                            // s0 from the false lookup and s4 from the true
                                            // lookup.
                                            s0 = GetSegment(b0, 3, false);
                                            s4 = GetSegment(b0, 3, true);
                                            // A copy of s0 stands in when the true lookup gives
                                            // null or the same segment. It is linked after s0's
                                            // predecessor so that chain is kept.
                                            if (s4 == null ||
                                                    (object)s4 == (object)s0)
                                            {
                                                s4 = new WallSegment(s0);
                                                ConnectSegments(s0.Previous, s4);
                                                added = true;
                                            }
                                            // Because b1 meets at its end, its side 0 is taken
                                            // with false and its side 2 with true. This is the
                                            // reverse of the beginning case.
                                            s6 = GetSegment(b1, 0, false);
                                            s7 = GetSegment(b1, 2, true);
                                            // s0 now starts where b1's side-0 run ends, and s4 now
                                            // ends where b1's side-2 run starts.
                                            s0.p1.CopyValuesFrom(s6.p2);
                                            ConnectSegments(s6, s0);
                                            s4.p2.CopyValuesFrom(s7.p1);
                                            ConnectSegments(s4, s7);
                                            // b1's end cap is inside the joint and is emptied, and
                                            // any copied piece goes to the front of b0's side 3.
                                            b1.WallSides[1].Segments.Clear();
                                            if (added)
                                            {
                                                b0.WallSides[3].Segments.Insert(0, s4);
                                            }
                                            return true;
                                        }
                                    }
                                    // No test matched for beginning-to-end, so control reaches
                                    // return false.
                                    break;
                                default:
                                    break;
                            }
                            break;
                        // From here b0 meets at its end. Its corners 1 and 2 and its cap side 1
                        // are used, and sides 0 and 2 are read at the opposite list ends.
                        case IntersectionLocation.End:
                            switch (xyl1)
                            {
                                case IntersectionLocation.Beginning:
                                    // First shared-face test: b0's corner 1 on b1's corner 0.
                                    if (b0.TopViewEdges[1].NearEqual(b1.TopViewEdges[0]))
                                    {
                                        if (!b0.TopViewEdges[2].NearEqual(b1.TopViewEdges[3]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            // At b0's end, side 0 is taken at its last index, so
                                            // it leads into b1's first side-0 segment.
                                            ws0 = b0.WallSides[0].Segments[b0.WallSides[0].Segments.Count - 1];
                                            ws1 = b1.WallSides[0].Segments[0];
                                            ConnectSegments(ws0, ws1);
                                            // The thinner wall's end cap is dropped, and the other
                                            // wall's cap is trimmed to the step.
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[2].Segments[0];
                                                ws1 = b1.WallSides[3].Segments[0];
                                                // b1's beginning cap now ends where b0's side 2
                                                // starts at b0's end.
                                                ws1.p2.CopyValuesFrom(ws0.p1);
                                                ConnectSegments(ws1, ws0);
                                                b0.WallSides[1].Segments.Clear();
                                            }
                                            else
                                            {
                                                ws0 = b0.WallSides[1].Segments[0];
                                                ws1 = b1.WallSides[2].Segments[b1.WallSides[2].Segments.Count - 1];
                                                // b0's end cap now starts where b1's side-2 run ends
                                                // at b1's beginning.
                                                ws0.p1.CopyValuesFrom(ws1.p2);
                                                ConnectSegments(ws1, ws0);
                                                b1.WallSides[3].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // Second shared-face test: b0's corner 2 on b1's corner 3, the
                                    // face through both walls' side 2.
                                    if (b0.TopViewEdges[2].NearEqual(b1.TopViewEdges[3]))
                                    {
                                        if (!b0.TopViewEdges[1].NearEqual(b1.TopViewEdges[0]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            ws0 = b0.WallSides[2].Segments[0];
                                            ws1 = b1.WallSides[2].Segments[b1.WallSides[2].Segments.Count - 1];
                                            // b1's side-2 run leads into b0's side-2 run at b0's
                                            // end.
                                            ConnectSegments(ws1, ws0);
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[0].Segments[b0.WallSides[0].Segments.Count - 1];
                                                ws1 = b1.WallSides[3].Segments[0];
                                                // b1's cap now starts where b0's side-0 run ends.
                                                ws1.p1.CopyValuesFrom(ws0.p2);
                                                ConnectSegments(ws0, ws1);
                                                b0.WallSides[1].Segments.Clear();
                                            }
                                            else
                                            {
                                                ws0 = b0.WallSides[1].Segments[0];
                                                ws1 = b1.WallSides[0].Segments[0];
                                                // b0's cap now ends where b1's side 0 begins.
                                                ws0.p2.CopyValuesFrom(ws1.p1);
                                                ConnectSegments(ws0, ws1);
                                                b1.WallSides[3].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // b0's end face lies within b1's beginning face, so b1's cap
                                    // side 3 is split around b0.
                                    if (b0.TopViewEdges[1].OnLineSegment(b1.TopViewEdges[0], b1.TopViewEdges[3], false))
                                    {
                                        if (b0.TopViewEdges[2].OnLineSegment(b1.TopViewEdges[0], b1.TopViewEdges[3], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s2;
                                            WallSegment s3;
                                            WallSegment s5;
                                            // At b0's end, the true lookup is on side 2 and the
                                            // false lookup on side 0. This is the reverse of the
                                            // beginning case, so the split pieces meet the right
                                            // faces.
                                            s0 = GetSegment(b0, 2, true);
                                            s2 = GetSegment(b0, 0, false);
                                            s3 = GetSegment(b1, 3, true);
                                            s5 = GetSegment(b1, 3, false);
                                            // One piece alone cannot cover both sides of b0, so a
                                            // copy is made when the lookups do not give two
                                            // distinct segments.
                                            if (s5 == null ||
                                                    (object)s5 == (object)s3)
                                            {
                                                s5 = new WallSegment(s3);
                                                added = true;
                                            }
                                            // The first piece ends at b0's side-2 start, and the
                                            // second starts at b0's side-0 end.
                                            s3.p2.CopyValuesFrom(s0.p1);
                                            ConnectSegments(s3, s0);
                                            s5.p1.CopyValuesFrom(s2.p2);
                                            ConnectSegments(s2, s5);
                                            // b0's end cap is emptied, and any copy is appended to
                                            // b1's side 3.
                                            b0.WallSides[1].Segments.Clear();
                                            if (added)
                                            {
                                                b1.WallSides[3].Segments.Add(s5);
                                            }
                                            return true;
                                        }
                                    }
                                    // b1's beginning face lies within b0's end face, so b0's end
                                    // cap side 1 is split around b1.
                                    if (b1.TopViewEdges[0].OnLineSegment(b0.TopViewEdges[1], b0.TopViewEdges[2], false))
                                    {
                                        if (b1.TopViewEdges[3].OnLineSegment(b0.TopViewEdges[1], b0.TopViewEdges[2], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s1;
                                            WallSegment s2;
                                            WallSegment s4;
                                            // s0 from the false lookup and s1 from the true lookup
                                            // are the two pieces of b0's end cap.
                                            s0 = GetSegment(b0, 1, false);
                                            s1 = GetSegment(b0, 1, true);
                                            if (s1 == null ||
                                                    (object)s1 == (object)s0)
                                            {
                                                // The copy is linked after s0's predecessor so the
                                                // chain leading into b0's cap stays connected.
                                                s1 = new WallSegment(s0);
                                                ConnectSegments(s0.Previous, s1);
                                                added = true;
                                            }
                                            s2 = GetSegment(b1, 2, false);
                                            s4 = GetSegment(b1, 0, true);
                                            // s0 now starts where b1's side-2 run ends, and s1 now
                                            // ends where b1's side-0 run begins.
                                            s0.p1.CopyValuesFrom(s2.p2);
                                            ConnectSegments(s2, s0);
                                            s1.p2.CopyValuesFrom(s4.p1);
                                            ConnectSegments(s1, s4);
                                            // b1's beginning cap is inside the joint and is
                                            // emptied, and any copy goes to the front of b0's side
                                            // 1.
                                            b1.WallSides[3].Segments.Clear();
                                            if (added)
                                            {
                                                b0.WallSides[1].Segments.Insert(0, s1);
                                            }
                                            return true;
                                        }
                                    }
                                    // No end-to-beginning pattern matched, so nothing is joined.
                                    break;
                                // Both walls meet at their ends. Each uses corners 1 and 2 and cap
                                // side 1, and the corners pair crosswise.
                                case IntersectionLocation.End:
                                    // First shared-face test: b0's corner 1 on b1's corner 2.
                                    if (b0.TopViewEdges[1].NearEqual(b1.TopViewEdges[2]))
                                    {
                                        if (!b0.TopViewEdges[2].NearEqual(b1.TopViewEdges[1]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            ws0 = b0.WallSides[0].Segments[b0.WallSides[0].Segments.Count - 1];
                                            ws1 = b1.WallSides[2].Segments[0];
                                            // Across this joint, b0's side-0 run leads into b1's
                                            // side-2 run.
                                            ConnectSegments(ws0, ws1);
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[2].Segments[0];
                                                ws1 = b1.WallSides[1].Segments[0];
                                                // b1's end cap now ends where b0's side 2 starts.
                                                ws1.p2.CopyValuesFrom(ws0.p1);
                                                ConnectSegments(ws1, ws0);
                                                b0.WallSides[1].Segments.Clear();
                                            }
                                            else
                                            {
                                                ws0 = b0.WallSides[1].Segments[0];
                                                ws1 = b1.WallSides[0].Segments[b1.WallSides[0].Segments.Count - 1];
                                                // b0's end cap now starts where b1's side-0 run
                                                // ends.
                                                ws0.p1.CopyValuesFrom(ws1.p2);
                                                ConnectSegments(ws1, ws0);
                                                b1.WallSides[1].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // Second shared-face test: b0's corner 2 on b1's corner 1.
                                    if (b0.TopViewEdges[2].NearEqual(b1.TopViewEdges[1]))
                                    {
                                        if (!b0.TopViewEdges[1].NearEqual(b1.TopViewEdges[2]))
                                        {
                                            WallSegment ws0;
                                            WallSegment ws1;
                                            ws0 = b0.WallSides[2].Segments[0];
                                            ws1 = b1.WallSides[0].Segments[b1.WallSides[0].Segments.Count - 1];
                                            // b1's side-0 run leads into b0's side-2 run on this
                                            // face.
                                            ConnectSegments(ws1, ws0);
                                            if (b0.Thickness < b1.Thickness)
                                            {
                                                ws0 = b0.WallSides[0].Segments[b0.WallSides[0].Segments.Count - 1];
                                                ws1 = b1.WallSides[1].Segments[0];
                                                // b1's end cap now starts where b0's side-0 run
                                                // ends.
                                                ws1.p1.CopyValuesFrom(ws0.p2);
                                                ConnectSegments(ws0, ws1);
                                                b0.WallSides[1].Segments.Clear();
                                            }
                                            else
                                            {
                                                ws0 = b0.WallSides[1].Segments[0];
                                                ws1 = b1.WallSides[2].Segments[0];
                                                // b0's end cap now ends where b1's side 2 begins.
                                                ws0.p2.CopyValuesFrom(ws1.p1);
                                                ConnectSegments(ws0, ws1);
                                                b1.WallSides[1].Segments.Clear();
                                            }
                                            return true;
                                        }
                                    }
                                    // b0's end face lies within b1's end face, so b1's cap side 1
                                    // is split around b0.
                                    if (b0.TopViewEdges[1].OnLineSegment(b1.TopViewEdges[1], b1.TopViewEdges[2], false))
                                    {
                                        if (b0.TopViewEdges[2].OnLineSegment(b1.TopViewEdges[1], b1.TopViewEdges[2], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s2;
                                            WallSegment s3;
                                            WallSegment s5;
                                            s0 = GetSegment(b0, 2, true);
                                            s2 = GetSegment(b0, 0, false);
                                            s3 = GetSegment(b1, 1, true);
                                            // The second piece must differ from the first. A copy
                                            // of s3 is made when the lookup returns null or the
                                            // same segment.
                                            s5 = GetSegment(b1, 1, false);
                                            if (s5 == null ||
                                                    (object)s5 == (object)s3)
                                            {
                                                s5 = new WallSegment(s3);
                                                added = true;
                                            }
                                            // The two pieces are bounded by b0's side-2 start and
                                            // b0's side-0 end, leaving the middle of the cap to
                                            // b0.
                                            s3.p2.CopyValuesFrom(s0.p1);
                                            ConnectSegments(s3, s0);
                                            s5.p1.CopyValuesFrom(s2.p2);
                                            ConnectSegments(s2, s5);
                                            // b0's end cap is emptied, and any copy is appended to
                                            // b1's side 1.
                                            b0.WallSides[1].Segments.Clear();
                                            if (added)
                                            {
                                                b1.WallSides[1].Segments.Add(s5);
                                            }
                                            return true;
                                        }
                                    }
                                    // b1's end face lies within b0's end face, so b0's cap side 1
                                    // is split around b1.
                                    if (b1.TopViewEdges[1].OnLineSegment(b0.TopViewEdges[1], b0.TopViewEdges[2], false))
                                    {
                                        if (b1.TopViewEdges[2].OnLineSegment(b0.TopViewEdges[1], b0.TopViewEdges[2], false))
                                        {
                                            bool added = false;
                                            WallSegment s0;
                                            WallSegment s4;
                                            WallSegment s6;
                                            WallSegment s7;
                                            s0 = GetSegment(b0, 1, false);
                                            s4 = GetSegment(b0, 1, true);
                                            if (s4 == null ||
                                                    (object)s4 == (object)s0)
                                            {
                                                // The copy takes over s0's predecessor link before
                                                // s0 is moved to follow b1's side 0.
                                                s4 = new WallSegment(s0);
                                                ConnectSegments(s0.Previous, s4);
                                                added = true;
                                            }
                                            s6 = GetSegment(b1, 0, false);
                                            s7 = GetSegment(b1, 2, true);
                                            // s0 now starts where b1's side-0 run ends, and s4 now
                                            // ends where b1's side-2 run starts.
                                            s0.p1.CopyValuesFrom(s6.p2);
                                            ConnectSegments(s6, s0);
                                            s4.p2.CopyValuesFrom(s7.p1);
                                            ConnectSegments(s4, s7);
                                            // b1's end cap is emptied, and any copied piece goes
                                            // to the front of b0's side 1.
                                            b1.WallSides[1].Segments.Clear();
                                            if (added)
                                            {
                                                b0.WallSides[1].Segments.Insert(0, s4);
                                            }
                                            return true;
                                        }
                                    }
                                    break;
                                default:
                                    break;
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
            // Reached when no pattern matched. This covers non-parallel walls of unequal
            // thickness, corner mismatches, and locations other than Beginning or End.
            return false;
        }
    }
}
