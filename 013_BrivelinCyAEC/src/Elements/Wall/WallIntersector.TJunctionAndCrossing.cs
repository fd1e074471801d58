/*
 * Reshapes the segment chains on the faces of two walls where they meet. IntersectEndWithMiddle
 * handles one wall's beginning or end meeting the middle of the other wall. IntersectCrossingWalls
 * handles walls whose center lines cross. Both find the segments hit on sides 0 and 2, copy a hit
 * segment and insert the copy just before it so that one face becomes two pieces, then relink them
 * with LinkSegments or Previous.Next and move the shared points. IntersectEndWithMiddle hands over
 * to IntersectCrossingWalls when all four face pairings meet, and only IntersectCrossingWalls
 * calls BuildEdgesFromSegments afterwards.
 */
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using System;

namespace Brivelin.CyAEC.Elements.Wall
{
  public sealed partial class WallIntersector
  {
    /// <summary>
    /// Joins a wall whose beginning or end touches the middle of another wall (a T junction).
    /// Returns false unless exactly the other wall is hit Between; crossings of two middles go to
    /// IntersectCrossingWalls instead.
    /// </summary>
    private static bool IntersectEndWithMiddle(BaseWall wall, IntersectionLocation wallLocation, BaseWall otherWall, IntersectionLocation otherLocation)
    {
      if (otherLocation != IntersectionLocation.Between)
        return false;
      if (wallLocation == IntersectionLocation.Between)
        return false;
      // A divider wall on the receiving side is handled by Intersect_WallByDivideRoomWall, so the face splitting below only
      // applies to ordinary walls.
      if (otherWall is DivideRoomWall)
        return WallIntersector.Intersect_WallByDivideRoomWall(wall, wallLocation, otherWall, otherLocation);
      // miter and miter1 hold this wall's side 0 and side 2 segments at the touching end. miter2
      // to miter5 hold the other wall's side 0 and side 2 segments reached by those two lines,
      // with the meeting points in v to v3. A null entry means that line reached no segment.
      WallSegment miter = (WallSegment) null;
      WallSegment miter1 = (WallSegment) null;
      WallSegment miter2 = (WallSegment) null;
      WallSegment miter3 = (WallSegment) null;
      WallSegment miter4 = (WallSegment) null;
      WallSegment miter5 = (WallSegment) null;
      Vector2 v = new Vector2();
      Vector2 v1 = new Vector2();
      Vector2 v2 = new Vector2();
      Vector2 v3 = new Vector2();
      switch (wallLocation)
      {
        // At a beginning, side 0's line (miter) gives miter2 on the other wall's side 0 at v and
        // miter4 on its side 2 at v2. Side 2's line (miter1) gives miter3 at v1 and miter5 at v3.
        case IntersectionLocation.Beginning:
          miter = WallIntersector.GetTopBottomSegment(wall, 0, true);
          miter1 = WallIntersector.GetTopBottomSegment(wall, 2, false);
          // GetSegment returns the other wall's segment on the given side that the line reaches,
          // and writes the meeting point into the ref vector.
          miter2 = WallIntersector.GetSegment(otherWall, 0, (Line2) miter, ref v, false);
          miter3 = WallIntersector.GetSegment(otherWall, 0, (Line2) miter1, ref v1, true);
          miter4 = WallIntersector.GetSegment(otherWall, 2, (Line2) miter, ref v2, false);
          miter5 = WallIntersector.GetSegment(otherWall, 2, (Line2) miter1, ref v3, true);
          // When every face of this wall reaches both faces of the other wall, the walls cross
          // fully, so the four-way split in IntersectCrossingWalls is used instead of a T join.
          if (miter2 != null && miter3 != null && miter4 != null && miter5 != null)
            return WallIntersector.IntersectCrossingWalls(wall, wallLocation, otherWall, otherLocation);
          // Only side 0's line reaches both faces of the other wall. The face whose hit lies
          // farther from miter.p1 is the one split. For example, with miter.p1 at (0,0), v at
          // (0,3) and v2 at (0,5), 5 > 3 selects miter4 on side 2; equal distances select miter2.
          if (miter2 != null && miter4 != null)
          {
            // Side 3 is emptied in every branch that joins, since this end now meets the other
            // wall's face rather than standing on its own.
            wall.WallSides[3].Segments.Clear();
            double distanceTo1 = miter.p1.GetDistanceTo(v);
            if (miter.p1.GetDistanceTo(v2) > distanceTo1)
            {
              // The copy keeps miter4's endpoints and takes its place after miter4.Previous.
              // UpdateLine then joins the copy to miter at v2 and joins miter1 to the original
              // miter4 at v3, so the face is split around this wall's end.
              WallSegment wallSegment = new WallSegment(miter4.WallSide, miter4.p1, miter4.p2);
              miter4.WallSide.Segments.Insert(miter4.WallSide.Segments.IndexOf(miter4), wallSegment);
              WallIntersector.LinkSegments(miter4.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter, v2);
              WallIntersector.UpdateLine(miter1, miter4, v3);
              return true;
            }
            // Otherwise the side 0 segment miter2 is split the same way, meeting miter at v and
            // miter1 at v1.
            WallSegment wallSegment1 = new WallSegment(miter2.WallSide, miter2.p1, miter2.p2);
            miter2.WallSide.Segments.Insert(miter2.WallSide.Segments.IndexOf(miter2), wallSegment1);
            WallIntersector.LinkSegments(miter2.Previous, wallSegment1);
            WallIntersector.UpdateLine(wallSegment1, miter, v);
            WallIntersector.UpdateLine(miter1, miter2, v1);
            return true;
          }
          // Only side 2's line reaches both faces, and here the nearer hit from miter1.p1 wins.
          // For example, v1 at distance 2 and v3 at distance 4 gives 2 < 4, which selects miter3
          // on side 0; equal distances select miter5.
          if (miter3 != null && miter5 != null)
          {
            wall.WallSides[3].Segments.Clear();
            double distanceTo2 = miter1.p1.GetDistanceTo(v1);
            double distanceTo3 = miter1.p1.GetDistanceTo(v3);
            if (distanceTo2 < distanceTo3)
            {
              WallSegment wallSegment = new WallSegment(miter3.WallSide, miter3.p1, miter3.p2);
              miter3.WallSide.Segments.Insert(miter3.WallSide.Segments.IndexOf(miter3), wallSegment);
              WallIntersector.LinkSegments(miter3.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter, v);
              WallIntersector.UpdateLine(miter1, miter3, v1);
              return true;
            }
            WallSegment wallSegment2 = new WallSegment(miter5.WallSide, miter5.p1, miter5.p2);
            miter5.WallSide.Segments.Insert(miter5.WallSide.Segments.IndexOf(miter5), wallSegment2);
            WallIntersector.LinkSegments(miter5.Previous, wallSegment2);
            WallIntersector.UpdateLine(wallSegment2, miter, v2);
            WallIntersector.UpdateLine(miter1, miter5, v3);
            return true;
          }
          // Both of this wall's lines meet only the other wall's side 0. If they landed on the
          // same segment object, that segment is split as above. If they landed on two different
          // segments, those segments are joined directly to miter and miter1 without inserting a
          // copy.
          if (miter2 != null && miter3 != null && (miter4 == null && miter5 == null))
          {
            wall.WallSides[3].Segments.Clear();
            if (object.ReferenceEquals(miter2, miter3))
            {
              WallSegment wallSegment = new WallSegment(miter2.WallSide, miter2.p1, miter2.p2);
              miter2.WallSide.Segments.Insert(miter2.WallSide.Segments.IndexOf(miter2), wallSegment);
              WallIntersector.LinkSegments(miter2.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter, v);
              WallIntersector.UpdateLine(miter1, miter2, v1);
            }
            else
            {
              WallIntersector.UpdateLine(miter2, miter, v);
              WallIntersector.UpdateLine(miter1, miter3, v1);
            }
            return true;
          }
          // This is the mirror case for the other wall's side 2, using v2 and v3.
          if (miter4 != null && miter5 != null && (miter2 == null && miter3 == null))
          {
            wall.WallSides[3].Segments.Clear();
            if (object.ReferenceEquals(miter4, miter5))
            {
              WallSegment wallSegment = new WallSegment(miter4.WallSide, miter4.p1, miter4.p2);
              miter4.WallSide.Segments.Insert(miter4.WallSide.Segments.IndexOf(miter4), wallSegment);
              WallIntersector.LinkSegments(miter4.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter, v2);
              WallIntersector.UpdateLine(miter1, miter4, v3);
            }
            else
            {
              WallIntersector.UpdateLine(miter4, miter, v2);
              WallIntersector.UpdateLine(miter1, miter5, v3);
            }
            return true;
          }
          else if (miter2 != null && miter3 == null && (miter4 == null && miter5 == null))
          {
            wall.WallSides[3].Segments.Clear();
            // Only side 0's line meets the other wall, at miter2. The second joint is found by
            // extending side 2's line (miter1) to miter2's line. If those lines do not meet,
            // control falls through to the final return false.
            WallSegment wallSegment = new WallSegment(miter2.WallSide, miter2.p1, miter2.p2);
            miter2.WallSide.Segments.Insert(miter2.WallSide.Segments.IndexOf(miter2), wallSegment);
            WallIntersector.LinkSegments(miter2.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter1, (Line2) miter2);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter, v);
              WallIntersector.UpdateLine(miter1, miter2, lineIntersectionResult.IntersectionPoint);
              return true;
            }
          }
          else if (miter3 != null && miter2 == null && (miter4 == null && miter5 == null))
          {
            wall.WallSides[3].Segments.Clear();
            // Only side 2's line meets, at miter3. The joint for side 0 comes from extending miter
            // to miter3's line, while miter1 meets the original miter3 at v1.
            WallSegment wallSegment = new WallSegment(miter3.WallSide, miter3.p1, miter3.p2);
            miter3.WallSide.Segments.Insert(miter3.WallSide.Segments.IndexOf(miter3), wallSegment);
            WallIntersector.LinkSegments(miter3.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter, (Line2) miter3);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter, lineIntersectionResult.IntersectionPoint);
              WallIntersector.UpdateLine(miter1, miter3, v1);
              return true;
            }
          }
          else if (miter4 != null && miter2 == null && (miter5 == null && miter3 == null))
          {
            wall.WallSides[3].Segments.Clear();
            // Only side 0's line meets, at miter4 on the other wall's side 2. Side 2's joint comes
            // from extending miter1 to miter4's line.
            WallSegment wallSegment = new WallSegment(miter4.WallSide, miter4.p1, miter4.p2);
            miter4.WallSide.Segments.Insert(miter4.WallSide.Segments.IndexOf(miter4), wallSegment);
            WallIntersector.LinkSegments(miter4.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter1, (Line2) miter4);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter, v2);
              WallIntersector.UpdateLine(miter1, miter4, lineIntersectionResult.IntersectionPoint);
              return true;
            }
          }
          else if (miter5 != null && miter2 == null && (miter3 == null && miter4 == null))
          {
            wall.WallSides[3].Segments.Clear();
            // Only side 2's line meets, at miter5. Side 0's joint comes from extending miter to
            // miter5's line, and miter1 meets the original miter5 at v3.
            WallSegment wallSegment = new WallSegment(miter5.WallSide, miter5.p1, miter5.p2);
            miter5.WallSide.Segments.Insert(miter5.WallSide.Segments.IndexOf(miter5), wallSegment);
            WallIntersector.LinkSegments(miter5.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter, (Line2) miter5);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter, lineIntersectionResult.IntersectionPoint);
              WallIntersector.UpdateLine(miter1, miter5, v3);
              return true;
            }
          }
          // This is reached when no pattern matches. For example, miter2 and miter5 both set with
          // the other two null fits no branch and ends in false.
          break;
        // At an end the roles of the two lines swap. Side 2's line (miter1) gives v and v2, and
        // side 0's line (miter) gives v1 and v3. The GetTopBottomSegment flags are reversed, so
        // each branch below mirrors its counterpart above with miter and miter1 exchanged and side
        // 1 cleared instead of side 3.
        case IntersectionLocation.End:
          miter = WallIntersector.GetTopBottomSegment(wall, 0, false);
          miter1 = WallIntersector.GetTopBottomSegment(wall, 2, true);
          miter2 = WallIntersector.GetSegment(otherWall, 0, (Line2) miter1, ref v, false);
          miter3 = WallIntersector.GetSegment(otherWall, 0, (Line2) miter, ref v1, true);
          miter4 = WallIntersector.GetSegment(otherWall, 2, (Line2) miter1, ref v2, false);
          miter5 = WallIntersector.GetSegment(otherWall, 2, (Line2) miter, ref v3, true);
          if (miter2 != null && miter3 != null && miter4 != null && miter5 != null)
            return WallIntersector.IntersectCrossingWalls(wall, wallLocation, otherWall, otherLocation);
          // Side 2's line reaches both faces. The hit farther from miter1.p1 picks the face to
          // split, as in the beginning case.
          if (miter2 != null && miter4 != null)
          {
            wall.WallSides[1].Segments.Clear();
            double distanceTo1 = miter1.p1.GetDistanceTo(v);
            if (miter1.p1.GetDistanceTo(v2) > distanceTo1)
            {
              WallSegment wallSegment = new WallSegment(miter4.WallSide, miter4.p1, miter4.p2);
              miter4.WallSide.Segments.Insert(miter4.WallSide.Segments.IndexOf(miter4), wallSegment);
              WallIntersector.LinkSegments(miter4.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter1, v2);
              WallIntersector.UpdateLine(miter, miter4, v3);
              return true;
            }
            WallSegment wallSegment1 = new WallSegment(miter2.WallSide, miter2.p1, miter2.p2);
            miter2.WallSide.Segments.Insert(miter2.WallSide.Segments.IndexOf(miter2), wallSegment1);
            WallIntersector.LinkSegments(miter2.Previous, wallSegment1);
            WallIntersector.UpdateLine(wallSegment1, miter1, v);
            WallIntersector.UpdateLine(miter, miter2, v1);
            return true;
          }
          else if (miter3 != null && miter5 != null)
          {
            // Side 0's line reaches both faces. The hit nearer to miter.p1 picks miter3; otherwise
            // miter5 is split.
            wall.WallSides[1].Segments.Clear();
            double distanceTo2 = miter.p1.GetDistanceTo(v1);
            double distanceTo3 = miter.p1.GetDistanceTo(v3);
            if (distanceTo2 < distanceTo3)
            {
              WallSegment wallSegment = new WallSegment(miter3.WallSide, miter3.p1, miter3.p2);
              miter3.WallSide.Segments.Insert(miter3.WallSide.Segments.IndexOf(miter3), wallSegment);
              WallIntersector.LinkSegments(miter3.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter1, v);
              WallIntersector.UpdateLine(miter, miter3, v1);
              return true;
            }
            WallSegment wallSegment2 = new WallSegment(miter5.WallSide, miter5.p1, miter5.p2);
            miter5.WallSide.Segments.Insert(miter5.WallSide.Segments.IndexOf(miter5), wallSegment2);
            WallIntersector.LinkSegments(miter5.Previous, wallSegment2);
            WallIntersector.UpdateLine(wallSegment2, miter1, v2);
            WallIntersector.UpdateLine(miter, miter5, v3);
            return true;
          }
          else if (miter2 != null && miter3 != null && (miter4 == null && miter5 == null))
          {
            // The same-segment case splits one copy, and the different-segment case joins the two
            // hit segments directly.
            wall.WallSides[1].Segments.Clear();
            if (object.ReferenceEquals(miter2, miter3))
            {
              WallSegment wallSegment = new WallSegment(miter2.WallSide, miter2.p1, miter2.p2);
              miter2.WallSide.Segments.Insert(miter2.WallSide.Segments.IndexOf(miter2), wallSegment);
              WallIntersector.LinkSegments(miter2.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter1, v);
              WallIntersector.UpdateLine(miter, miter2, v1);
            }
            else
            {
              WallIntersector.UpdateLine(miter2, miter1, v);
              WallIntersector.UpdateLine(miter, miter3, v1);
            }
            return true;
          }
          else if (miter4 != null && miter5 != null && (miter2 == null && miter3 == null))
          {
            wall.WallSides[1].Segments.Clear();
            if (object.ReferenceEquals(miter4, miter5))
            {
              WallSegment wallSegment = new WallSegment(miter4.WallSide, miter4.p1, miter4.p2);
              miter4.WallSide.Segments.Insert(miter4.WallSide.Segments.IndexOf(miter4), wallSegment);
              WallIntersector.LinkSegments(miter4.Previous, wallSegment);
              WallIntersector.UpdateLine(wallSegment, miter1, v2);
              WallIntersector.UpdateLine(miter, miter4, v3);
            }
            else
            {
              WallIntersector.UpdateLine(miter4, miter1, v2);
              WallIntersector.UpdateLine(miter, miter5, v3);
            }
            return true;
          }
          else if (miter2 != null && miter3 == null && (miter4 == null && miter5 == null))
          {
            // In the single-hit cases, the missing joint comes from extending this wall's other
            // face line to the hit segment's line. A miss leads to the final false.
            wall.WallSides[1].Segments.Clear();
            WallSegment wallSegment = new WallSegment(miter2.WallSide, miter2.p1, miter2.p2);
            miter2.WallSide.Segments.Insert(miter2.WallSide.Segments.IndexOf(miter2), wallSegment);
            WallIntersector.LinkSegments(miter2.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter, (Line2) miter2);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter1, v);
              WallIntersector.UpdateLine(miter, miter2, lineIntersectionResult.IntersectionPoint);
              return true;
            }
          }
          else if (miter4 != null && miter3 == null && (miter2 == null && miter5 == null))
          {
            wall.WallSides[1].Segments.Clear();
            WallSegment wallSegment = new WallSegment(miter4.WallSide, miter4.p1, miter4.p2);
            miter4.WallSide.Segments.Insert(miter4.WallSide.Segments.IndexOf(miter4), wallSegment);
            WallIntersector.LinkSegments(miter4.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter, (Line2) miter4);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter1, v2);
              WallIntersector.UpdateLine(miter, miter4, lineIntersectionResult.IntersectionPoint);
              return true;
            }
          }
          else if (miter3 != null && miter2 == null && (miter4 == null && miter5 == null))
          {
            wall.WallSides[1].Segments.Clear();
            WallSegment wallSegment = new WallSegment(miter3.WallSide, miter3.p1, miter3.p2);
            miter3.WallSide.Segments.Insert(miter3.WallSide.Segments.IndexOf(miter3), wallSegment);
            WallIntersector.LinkSegments(miter3.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter1, (Line2) miter3);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter1, lineIntersectionResult.IntersectionPoint);
              WallIntersector.UpdateLine(miter, miter3, v1);
              return true;
            }
          }
          else if (miter5 != null && miter4 == null && (miter2 == null && miter3 == null))
          {
            wall.WallSides[1].Segments.Clear();
            WallSegment wallSegment = new WallSegment(miter5.WallSide, miter5.p1, miter5.p2);
            miter5.WallSide.Segments.Insert(miter5.WallSide.Segments.IndexOf(miter5), wallSegment);
            WallIntersector.LinkSegments(miter5.Previous, wallSegment);
            Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines((Line2) miter1, (Line2) miter5);
            if (lineIntersectionResult.Hit)
            {
              WallIntersector.UpdateLine(wallSegment, miter1, lineIntersectionResult.IntersectionPoint);
              WallIntersector.UpdateLine(miter, miter5, v3);
              return true;
            }
          }
          break;
      }
      return false;
    }

    /// <summary>
    /// Splits all four faces where the two walls cross, and reconnects them so that each face turns
    /// onto a face of the other wall at the corner points. At least one of the two locations must
    /// be Between.
    /// </summary>
    private static bool IntersectCrossingWalls(BaseWall wall, IntersectionLocation wallLocation, BaseWall otherWall, IntersectionLocation otherLocation)
    {
      if (wallLocation != IntersectionLocation.Between && otherLocation != IntersectionLocation.Between)
        return false;
      // Two divider walls are joined by IntersectDivideWallsCrossing, which has no side faces to split here.
      if (wall is DivideRoomWall && otherWall is DivideRoomWall)
        return WallIntersector.IntersectDivideWallsCrossing(wall, wallLocation, otherWall, otherLocation);
      // Copies of both center lines are intersected, and the result must be a hit of type
      // Unlimited. Each line is then used to find the segment it crosses on sides 0 and 2 of the
      // other wall.
      Line2 line2_1 = new Line2(wall.CenterLine.p1.x, wall.CenterLine.p1.y, wall.CenterLine.p2.x, wall.CenterLine.p2.y);
      Line2 line2_2 = new Line2(otherWall.CenterLine.p1.x, otherWall.CenterLine.p1.y, otherWall.CenterLine.p2.x, otherWall.CenterLine.p2.y);
      Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines(line2_1, line2_2);
      if (!lineIntersectionResult.Hit || lineIntersectionResult.Type != Intersection2.LineIntersectionType.Unlimited)
        return false;
      WallSegment miter1 = WallIntersector.GetSegment(wall, 0, line2_2);
      WallSegment miter2 = WallIntersector.GetSegment(wall, 2, line2_2);
      WallSegment miter3 = WallIntersector.GetSegment(otherWall, 0, line2_1);
      WallSegment miter4 = WallIntersector.GetSegment(otherWall, 2, line2_1);
      // A missing crossed segment, or one absent from its side list, ends the join before either
      // wall is modified.
      if (miter1 == null || miter2 == null || (miter3 == null || miter4 == null))
        return false;
      int index1 = wall.WallSides[0].Segments.IndexOf(miter1);
      int index2 = wall.WallSides[2].Segments.IndexOf(miter2);
      int index3 = otherWall.WallSides[0].Segments.IndexOf(miter3);
      int index4 = otherWall.WallSides[2].Segments.IndexOf(miter4);
      if (index1 == -1 || index2 == -1 || (index3 == -1 || index4 == -1))
        return false;
      // Each crossed segment gets a copy that follows its old predecessor and sits at its old
      // index. Every face is thereby split into the copy, which precedes the crossing, and the
      // original, which follows it.
      WallSegment wallSegment1 = new WallSegment(miter1);
      miter1.Previous.Next = wallSegment1;
      WallSegment wallSegment2 = new WallSegment(miter2);
      miter2.Previous.Next = wallSegment2;
      WallSegment wallSegment3 = new WallSegment(miter3);
      miter3.Previous.Next = wallSegment3;
      WallSegment wallSegment4 = new WallSegment(miter4);
      miter4.Previous.Next = wallSegment4;
      wall.WallSides[0].Segments.Insert(index1, wallSegment1);
      wall.WallSides[2].Segments.Insert(index2, wallSegment2);
      otherWall.WallSides[0].Segments.Insert(index3, wallSegment3);
      otherWall.WallSides[2].Segments.Insert(index4, wallSegment4);
      Vector2 vector2_1 = (Vector2) null;
      Vector2 vector2_2 = (Vector2) null;
      Vector2 vector2_3 = (Vector2) null;
      Vector2 vector2_4 = (Vector2) null;
      // The corner points are: vector2_1 from this wall's side 0 and the other wall's side 0,
      // vector2_2 from this side 0 and the other side 2, vector2_3 from this side 2 and the other
      // side 0, and vector2_4 from this side 2 and the other side 2. All four must be Unlimited
      // hits.
      Intersection2.LineIntersectionResult lineIntersectionResult1 = Intersection2.IntersectionTwoLines((Line2) miter1, (Line2) miter3);
      if (lineIntersectionResult1.Hit && lineIntersectionResult1.Type == Intersection2.LineIntersectionType.Unlimited)
        vector2_1 = lineIntersectionResult1.IntersectionPoint;
      Intersection2.LineIntersectionResult lineIntersectionResult2 = Intersection2.IntersectionTwoLines((Line2) miter1, (Line2) miter4);
      if (lineIntersectionResult2.Hit && lineIntersectionResult2.Type == Intersection2.LineIntersectionType.Unlimited)
        vector2_2 = lineIntersectionResult2.IntersectionPoint;
      Intersection2.LineIntersectionResult lineIntersectionResult3 = Intersection2.IntersectionTwoLines((Line2) miter2, (Line2) miter3);
      if (lineIntersectionResult3.Hit && lineIntersectionResult3.Type == Intersection2.LineIntersectionType.Unlimited)
        vector2_3 = lineIntersectionResult3.IntersectionPoint;
      Intersection2.LineIntersectionResult lineIntersectionResult4 = Intersection2.IntersectionTwoLines((Line2) miter2, (Line2) miter4);
      if (lineIntersectionResult4.Hit && lineIntersectionResult4.Type == Intersection2.LineIntersectionType.Unlimited)
        vector2_4 = lineIntersectionResult4.IntersectionPoint;
      if (vector2_1 == null || vector2_2 == null || (vector2_3 == null || vector2_4 == null))
        return false;
      // A probe point is placed 0.1 behind each corner, along the face toward its p1. For example,
      // if miter1 runs from (0,1) to (10,1), the inverted direction is (-1,0), so a corner at
      // (5,1) gives the probe (4.9,1).
      Vector2 vector2_5 = miter1.p2.SubtractNormalized(miter1.p1).Inverted();
      Vector2 vector2_6 = miter2.p2.SubtractNormalized(miter2.p1).Inverted();
      Vector2 vector2_7 = vector2_1.AddedToPoint(0.1, vector2_5);
      Vector2 vector2_8 = vector2_3.AddedToPoint(0.1, vector2_6);
      // If the probe behind vector2_1 lies left of miter3 directed p1 to p2, this wall's first
      // side 0 piece runs to vector2_2 and continues into the other wall's side 2 remainder. The
      // other wall's first side 0 piece then ends at vector2_1 and continues into miter1.
      if (vector2_7.OnLeftSide(miter3.p1, miter3.p2))
      {
        wallSegment1.p2.CopyValuesFrom(vector2_2);
        miter4.p1.CopyValuesFrom(vector2_2);
        miter1.p1.CopyValuesFrom(vector2_1);
        wallSegment3.p2.CopyValuesFrom(vector2_1);
        WallIntersector.LinkSegments(wallSegment1, miter4);
        WallIntersector.LinkSegments(wallSegment3, miter1);
      }
      else
      {
        // Otherwise this wall's first side 0 piece ends at vector2_1 and turns into the other
        // wall's side 0 remainder. The other wall's first side 2 piece then ends at vector2_2 and
        // turns into miter1.
        wallSegment1.p2.CopyValuesFrom(vector2_1);
        miter3.p1.CopyValuesFrom(vector2_1);
        miter1.p1.CopyValuesFrom(vector2_2);
        wallSegment4.p2.CopyValuesFrom(vector2_2);
        WallIntersector.LinkSegments(wallSegment1, miter3);
        WallIntersector.LinkSegments(wallSegment4, miter1);
      }
      // Side 2 is reconnected the same way, using the probe behind vector2_3 and the corners
      // vector2_3 and vector2_4. It is tested against the same directed line miter3.
      if (vector2_8.OnLeftSide(miter3.p1, miter3.p2))
      {
        wallSegment2.p2.CopyValuesFrom(vector2_4);
        miter4.p1.CopyValuesFrom(vector2_4);
        miter2.p1.CopyValuesFrom(vector2_3);
        wallSegment3.p2.CopyValuesFrom(vector2_3);
        WallIntersector.LinkSegments(wallSegment2, miter4);
        WallIntersector.LinkSegments(wallSegment3, miter2);
      }
      else
      {
        wallSegment2.p2.CopyValuesFrom(vector2_3);
        miter3.p1.CopyValuesFrom(vector2_3);
        miter2.p1.CopyValuesFrom(vector2_4);
        wallSegment4.p2.CopyValuesFrom(vector2_4);
        WallIntersector.LinkSegments(wallSegment2, miter3);
        WallIntersector.LinkSegments(wallSegment4, miter2);
      }
      // Edges of both walls are rebuilt from the relinked segments, only after every corner point
      // has been written.
      wall.BuildEdgesFromSegments(false);
      otherWall.BuildEdgesFromSegments(false);
      return true;
    }
  }
}
