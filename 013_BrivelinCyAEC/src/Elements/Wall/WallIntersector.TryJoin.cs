/*
 * Joins the top-view outlines of two walls where they meet by editing both walls' segment lists in
 * place. Each wall has four sides of WallSegment objects, and the code pairs side 1 with corner
 * edge 1–2 and side 3 with edge 3–0. A join trims the segments of sides 0 and 2 to the crossing
 * points of their lines and chains them across the two walls with LinkSegments. It then empties
 * side 1 or 3 once the joined outline runs past it. TryJoinWalls tries the end-cap join before the
 * side-splitting join and stops at the first that reports a change, while TryJoinOverlappingEnds
 * merges two wall ends lying inside each other. Most steps pick a side's first or last segment
 * through GetTopBottomSegment, so they rely on each side's list staying in order, which the side
 * join restores by sorting.
 */
namespace Brivelin.CyAEC.Elements.Wall
{
	using Brivelin.CyAEC.Collections;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using System;


	public sealed partial class WallIntersector
	{
		/// <summary>
		/// Joins an end of wall against an end edge of other (corner 1–2 or corner 3–0). other's
		/// side 0 and side 2 segments are cut to wall's face lines, and the cap side between them
		/// is emptied. With atStart the face ends used are the start of sideIndex and the end of
		/// oppositeSideIndex; otherwise it is the reverse, so the two sides run in opposite
		/// directions around the wall. Returns true if at least one line intersection hit and was
		/// applied.
		/// </summary>
		private static bool TryJoinAtEndCap(BaseWall wall, BaseWall other, int sideIndex, int oppositeSideIndex, bool atStart)
		{
			bool result = false;
			// Parallel or opposite directions are rejected: the face lines would not cross at a
			// single point, so there is no corner to move endpoints to.
			Vector2 direction = new Vector2(wall.Direction);
			Vector2 otherDirection = new Vector2(other.Direction);
			if (direction.NearEqual(otherDirection, Tolerance) || direction.NearEqual(otherDirection.Inverted(), Tolerance))
			{
				return false;
			}
			// With the (0,2) pair, atStart uses side 0's first and side 2's last segment, which
			// are the same ends TryJoinOverlappingEnds treats as a wall's Beginning; with (2,0) it
			// reaches the wall's other end.
			if (atStart)
			{
				// The non-short-circuit | evaluates both counts. GetTopBottomSegment is then called only when both
				// sides have at least one segment.
				if (wall.WallSides[sideIndex].Segments.Count <= 0 | wall.WallSides[oppositeSideIndex].Segments.Count <= 0)
				{
					return false;
				}
				WallSegment sideStart = GetTopBottomSegment(wall, sideIndex, true);
				WallSegment oppositeEnd = GetTopBottomSegment(wall, oppositeSideIndex, false);
				// The test point is sideStart.p1, the start of the face; the NearEqual term also
				// accepts a point within Tolerance of corner 1.
				if (sideStart.p1.OnLineSegment(other.TopViewEdgesIntersected[1], other.TopViewEdgesIntersected[2], Tolerance) || sideStart.p1.NearEqual(other.TopViewEdgesIntersected[1], Tolerance))
				{
					// Skips the case where the side already ends at corner 1 or starts on corner 2.
					// Joining there would make a zero-length corner.
					if (!(sideStart.p2.NearEqual(other.TopViewEdgesIntersected[1], Tolerance) | sideStart.p1.NearEqual(other.TopViewEdgesIntersected[2], Tolerance)))
					{
						// In the code's pairing other's side 0 ends and side 2 begins at edge 1–2,
						// so these are the two faces of other that meet wall here.
						WallSegment otherSide0Last = GetTopBottomSegment(other, 0, false);
						WallSegment otherSide2First = GetTopBottomSegment(other, 2, true);
						// First corner: both endpoints touching it are moved onto the crossing of
						// the two face lines, so the faces meet exactly there.
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(otherSide0Last.p1, otherSide0Last.p2, sideStart.p1, sideStart.p2);
						if (intersection.Hit)
						{
							// CopyValuesFrom overwrites the existing points, so the segments stay
							// the same objects in their lists and only their ends move.
							otherSide0Last.p2.CopyValuesFrom(intersection.IntersectionPoint);
							sideStart.p1.CopyValuesFrom(intersection.IntersectionPoint);
							// LinkSegments takes the earlier segment first, matching its use with
							// segment.Previous and segment.Next below, so the outline runs from
							// other's side 0 into wall's side.
							LinkSegments(otherSide0Last, sideStart);
							// other's cap between its two faces is no longer part of the outline
							// once both faces are joined through wall.
							other.WallSides[1].Segments.Clear();
							result = true;
						}
						// The second corner is handled on its own; either hit alone sets result,
						// so one corner may be joined while the other is left as it was.
						intersection = Intersection2.IntersectionTwoLines(otherSide2First.p1, otherSide2First.p2, oppositeEnd.p1, oppositeEnd.p2);
						if (intersection.Hit)
						{
							otherSide2First.p1.CopyValuesFrom(intersection.IntersectionPoint);
							oppositeEnd.p2.CopyValuesFrom(intersection.IntersectionPoint);
							LinkSegments(oppositeEnd, otherSide2First);
							// oppositeSideIndex + 1 is side 3 for the (0,2) pair and side 1 for
							// (2,0), the side lying between oppositeEnd and sideStart.
							wall.WallSides[oppositeSideIndex + 1].Segments.Clear();
							result = true;
						}
					}
				}
				// This is not an else: the test also runs after the first block and sees
				// sideStart.p1 as that block may have moved it. Here the point is checked against
				// edge 3–0 or corner 3.
				if (sideStart.p1.OnLineSegment(other.TopViewEdgesIntersected[3], other.TopViewEdgesIntersected[0], Tolerance) || sideStart.p1.NearEqual(other.TopViewEdgesIntersected[3], Tolerance))
				{
					// Same zero-length guard as above with the corners swapped: the face must not
					// start at corner 0 or end at corner 3.
					if (!(sideStart.p1.NearEqual(other.TopViewEdgesIntersected[0], Tolerance) | sideStart.p2.NearEqual(other.TopViewEdgesIntersected[3], Tolerance)))
					{
						// On edge 3–0 the roles of other's faces swap: side 2 ends here and takes
						// sideStart, side 0 begins here and takes oppositeEnd, and other's side 3
						// is emptied.
						WallSegment otherSide2Last = GetTopBottomSegment(other, 2, false);
						WallSegment otherSide0First = GetTopBottomSegment(other, 0, true);
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(otherSide2Last.p1, otherSide2Last.p2, sideStart.p1, sideStart.p2);
						if (intersection.Hit)
						{
							otherSide2Last.p2.CopyValuesFrom(intersection.IntersectionPoint);
							sideStart.p1.CopyValuesFrom(intersection.IntersectionPoint);
							LinkSegments(otherSide2Last, sideStart);
							other.WallSides[3].Segments.Clear();
							result = true;
						}
						intersection = Intersection2.IntersectionTwoLines(otherSide0First.p1, otherSide0First.p2, oppositeEnd.p1, oppositeEnd.p2);
						if (intersection.Hit)
						{
							otherSide0First.p1.CopyValuesFrom(intersection.IntersectionPoint);
							oppositeEnd.p2.CopyValuesFrom(intersection.IntersectionPoint);
							LinkSegments(oppositeEnd, otherSide0First);
							wall.WallSides[oppositeSideIndex + 1].Segments.Clear();
							result = true;
						}
					}
				}
			}
			else
			{
				// The end branch mirrors the start branch: the touching point is sideEnd.p2, the
				// last point of side sideIndex, and the opposite face contributes its first
				// segment.
				if (wall.WallSides[sideIndex].Segments.Count <= 0 | wall.WallSides[oppositeSideIndex].Segments.Count <= 0)
				{
					return false;
				}
				WallSegment sideEnd = GetTopBottomSegment(wall, sideIndex, false);
				WallSegment oppositeStart = GetTopBottomSegment(wall, oppositeSideIndex, true);
				// A face ending on edge 1–2 or near corner 2 is linked ahead of other's first
				// side-2 segment, and other's last side-0 segment leads into oppositeStart.
				if (sideEnd.p2.OnLineSegment(other.TopViewEdgesIntersected[1], other.TopViewEdgesIntersected[2], Tolerance) || sideEnd.p2.NearEqual(other.TopViewEdgesIntersected[2], Tolerance))
				{
					// Skips a face that already ends at corner 1 or starts at corner 2.
					if (!(sideEnd.p2.NearEqual(other.TopViewEdgesIntersected[1], Tolerance) | sideEnd.p1.NearEqual(other.TopViewEdgesIntersected[2], Tolerance)))
					{
						WallSegment otherSide2First = GetTopBottomSegment(other, 2, true);
						WallSegment otherSide0Last = GetTopBottomSegment(other, 0, false);
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(otherSide2First.p1, otherSide2First.p2, sideEnd.p1, sideEnd.p2);
						if (intersection.Hit)
						{
							otherSide2First.p1.CopyValuesFrom(intersection.IntersectionPoint);
							sideEnd.p2.CopyValuesFrom(intersection.IntersectionPoint);
							LinkSegments(sideEnd, otherSide2First);
							other.WallSides[1].Segments.Clear();
							result = true;
						}
						intersection = Intersection2.IntersectionTwoLines(otherSide0Last.p1, otherSide0Last.p2, oppositeStart.p1, oppositeStart.p2);
						if (intersection.Hit)
						{
							otherSide0Last.p2.CopyValuesFrom(intersection.IntersectionPoint);
							oppositeStart.p1.CopyValuesFrom(intersection.IntersectionPoint);
							LinkSegments(otherSide0Last, oppositeStart);
							// sideIndex + 1 is side 1 for the (0,2) pair and side 3 for (2,0), the
							// side lying between sideEnd and oppositeStart.
							wall.WallSides[sideIndex + 1].Segments.Clear();
							result = true;
						}
					}
				}
				// Also not an else. On edge 3–0 other's side 0 starts and takes sideEnd, while its
				// side 2 ends and leads into oppositeStart.
				if (sideEnd.p2.OnLineSegment(other.TopViewEdgesIntersected[3], other.TopViewEdgesIntersected[0], Tolerance) || sideEnd.p2.NearEqual(other.TopViewEdgesIntersected[0], Tolerance))
				{
					if (!(sideEnd.p2.NearEqual(other.TopViewEdgesIntersected[3], Tolerance) | sideEnd.p1.NearEqual(other.TopViewEdgesIntersected[0], Tolerance)))
					{
						WallSegment otherSide0First = GetTopBottomSegment(other, 0, true);
						WallSegment otherSide2Last = GetTopBottomSegment(other, 2, false);
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(otherSide0First.p1, otherSide0First.p2, sideEnd.p1, sideEnd.p2);
						if (intersection.Hit)
						{
							otherSide0First.p1.CopyValuesFrom(intersection.IntersectionPoint);
							sideEnd.p2.CopyValuesFrom(intersection.IntersectionPoint);
							LinkSegments(sideEnd, otherSide0First);
							other.WallSides[3].Segments.Clear();
							result = true;
						}
						intersection = Intersection2.IntersectionTwoLines(otherSide2Last.p1, otherSide2Last.p2, oppositeStart.p1, oppositeStart.p2);
						if (intersection.Hit)
						{
							otherSide2Last.p2.CopyValuesFrom(intersection.IntersectionPoint);
							oppositeStart.p1.CopyValuesFrom(intersection.IntersectionPoint);
							LinkSegments(otherSide2Last, oppositeStart);
							wall.WallSides[sideIndex + 1].Segments.Clear();
							result = true;
						}
					}
				}
			}
			// Segments change only inside the hit branches, so false means nothing was modified.
			return result;
		}

		/// <summary>
		/// True when point lies on segment strictly between its ends and no top-view corner of wall
		/// lies on that segment. These tests use the overloads without the Tolerance argument.
		/// Example: segment (0,0)–(10,0) with point (4,0) gives true, unless some corner of wall
		/// such as (6,0) also lies on it; point (0,0) gives false because it matches p1.
		/// </summary>
		private static bool IsSplitPoint(BaseWall wall, BaseWall other, Vector2 point, WallSegment segment)
		{
			bool result = false;
			if (point.OnLineSegment(segment.p1, segment.p2))
			{
				if (!point.NearEqual(segment.p1))
				{
					if (!point.NearEqual(segment.p2))
					{
						result = true;
						// The loop does not stop at the first match; any one corner on the segment
						// makes the result false.
						for (int i = 0; i < 4; i++)
						{
							if (wall.TopViewEdgesIntersected[i].OnLineSegment(segment.p1, segment.p2))
							{
								result = false;
							}
						}
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Joins wall's face end into the middle of a side-0 or side-2 segment of other, splitting
		/// that segment where the face end lands. The other face end of wall is then cut on the
		/// same segment, on another segment of that side, or on an end segment of other's opposite
		/// face. Returns true as soon as a split point is found, even when the later cut finds
		/// nothing.
		/// </summary>
		private static bool TryJoinAtSide(BaseWall wall, BaseWall other, int sideIndex, int oppositeSideIndex, bool atStart)
		{
			bool result = false;
			Vector2 direction = new Vector2(wall.Direction);
			Vector2 otherDirection = new Vector2(other.Direction);
			if (direction.NearEqual(otherDirection, Tolerance) || direction.NearEqual(otherDirection.Inverted(), Tolerance))
			{
				return false;
			}
			if (atStart)
			{
				if (wall.WallSides[sideIndex].Segments.Count <= 0 | wall.WallSides[oppositeSideIndex].Segments.Count <= 0)
				{
					return false;
				}
				WallSegment sideStart = GetTopBottomSegment(wall, sideIndex, true);
				WallSegment oppositeEnd = GetTopBottomSegment(wall, oppositeSideIndex, false);
				// Segments to drop are collected and removed after each split, because the inner
				// scans walk the same list by index.
				WallSegmentList removedSegments = new WallSegmentList();
				// otherSide takes 0 and then 2; sides 1 and 3 of other are never split.
				for (int otherSide = 0; otherSide < 4; otherSide += 2)
				{
					int segmentIndex = 0;
					// Count is read on every pass, so pieces appended during the scan are visited
					// too.
					while (segmentIndex < other.WallSides[otherSide].Segments.Count)
					{
						removedSegments.Clear();
						WallSegment segment = other.WallSides[otherSide].Segments[segmentIndex];
						if (IsSplitPoint(wall, other, sideStart.p1, segment))
						{
							// The head keeps segment's start and ends where wall's face starts.
							// Example: segment (0,0)–(10,0) split at (4,0) gives head (0,0)–(4,0),
							// which is linked into sideStart.
							WallSegment headSegment = new WallSegment(segment);
							headSegment.p2.CopyValuesFrom(sideStart.p1);
							// A near-zero head is neither added nor linked and segment is not
							// marked for removal on this path; result is still set below.
							if (!Util.NearZero(headSegment.Length))
							{
								LinkSegments(segment.Previous, headSegment);
								other.WallSides[otherSide].Segments.Add(headSegment);
								LinkSegments(headSegment, sideStart);
								removedSegments.Add(segment);
							}
							result = true;
							// Only the two First_CrossesSecond…OnJunction result types are
							// accepted on the split segment; any other result goes to the scan in
							// the else branch.
							Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(oppositeEnd.p1, oppositeEnd.p2, segment.p1, segment.p2);
							if (intersection.Hit && (intersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_SecondIntersectionOnJunction || intersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_FirstIntersectionOnJunction))
							{
								// With split (4,0) and crossing (6,0) on segment (0,0)–(10,0), the
								// side keeps (0,0)–(4,0) and (6,0)–(10,0), and wall's two faces
								// meet other's face in the gap between them.
								WallSegment tailSegment = new WallSegment(segment);
								tailSegment.p1.CopyValuesFrom(intersection.IntersectionPoint);
								if (!Util.NearZero(tailSegment.Length))
								{
									other.WallSides[otherSide].Segments.Add(tailSegment);
								}
								// The tail is linked to segment.Next even when it is too short to
								// be added.
								LinkSegments(tailSegment, segment.Next);
								oppositeEnd.p2.CopyValuesFrom(intersection.IntersectionPoint);
								LinkSegments(oppositeEnd, tailSegment);
								// The Contains check stops segment from being listed twice when
								// the head branch already listed it.
								if (!removedSegments.Contains(segment))
								{
									removedSegments.Add(segment);
								}
								// Empties side 3 for sideIndex 0 and side 1 for sideIndex 2,
								// matching oppositeSideIndex + 1 in the end-cap join.
								if (sideIndex == 0)
								{
									wall.WallSides[3].Segments.Clear();
								}
								if (sideIndex == 2)
								{
									wall.WallSides[1].Segments.Clear();
								}
							}
							else
							{
								// The crossing is not on segment, so the segments of the same side
								// are scanned for one that oppositeEnd crosses with an accepted
								// type.
								int crossIndex = 0;
								while (crossIndex < other.WallSides[otherSide].Segments.Count)
								{
									WallSegment crossSegment = other.WallSides[otherSide].Segments[crossIndex];
									Intersection2.LineIntersectionResult crossIntersection = Intersection2.IntersectionTwoLines(oppositeEnd.p1, oppositeEnd.p2, crossSegment.p1, crossSegment.p2);
									if (crossIntersection.Hit && (crossIntersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_SecondIntersectionOnJunction || crossIntersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_FirstIntersectionOnJunction))
									{
										WallSegment crossTail = new WallSegment(crossSegment);
										crossTail.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
										// A near-zero tail is skipped, and the scan moves on with
										// nothing changed.
										if (Util.NearZero(crossTail.Length))
										{
											crossIndex++;
											continue;
										}
										LinkSegments(crossTail, crossSegment.Next);
										other.WallSides[otherSide].Segments.Add(crossTail);
										// The split segment and crossSegment are both dropped
										// after the scan.
										removedSegments.Add(segment);
										removedSegments.Add(crossSegment);
										oppositeEnd.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
										// oppositeEnd.p2 has already moved, so when the face
										// shrinks to near zero the scan goes on with that change
										// in place but with no link made and no side cleared.
										if (Util.NearZero(oppositeEnd.Length))
										{
											crossIndex++;
											continue;
										}
										LinkSegments(oppositeEnd, crossTail);
										if (sideIndex == 0)
										{
											wall.WallSides[3].Segments.Clear();
										}
										if (sideIndex == 2)
										{
											wall.WallSides[1].Segments.Clear();
										}
										// Setting crossIndex to Count ends the scan after the
										// first accepted crossing.
										crossIndex = other.WallSides[otherSide].Segments.Count;
										continue;
									}
									// crossSegment had no accepted crossing. Every path below ends
									// in break, so the scan only reaches a later crossSegment
									// through the near-zero continues above. On face 0 the
									// fallback cuts oppositeEnd on an end segment of other's side
									// 2.
									if (otherSide == 0)
									{
										WallSegment frontEdge = GetTopBottomSegment(other, 2, true);
										crossIntersection = Intersection2.IntersectionTwoLines(oppositeEnd.p1, oppositeEnd.p2, frontEdge.p1, frontEdge.p2);
										// Only a plain CrossIntersection counts for these end
										// segments; any other result ends the scan with
										// oppositeEnd unchanged.
										if (!crossIntersection.Hit || crossIntersection.Type != Intersection2.LineIntersectionType.CrossIntersection)
										{
											break;
										}
										// Compares the unit direction from frontEdge.p1 to p2 with
										// the direction from frontEdge.p1 to the crossing.
										// Example: p1 (0,0), p2 (0,5) and crossing (0,-2) give
										// (0,1) and (0,-1), so p1 is pulled back to (0,-2) and the
										// edge grows. A crossing at (0,3) gives the same direction
										// and falls through to the last-segment test.
										if (!frontEdge.p2.SubtractNormalized(frontEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(frontEdge.p1), Tolerance))
										{
											frontEdge.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
											oppositeEnd.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
											LinkSegments(oppositeEnd, frontEdge);
											if (sideIndex == 0)
											{
												wall.WallSides[3].Segments.Clear();
											}
											if (sideIndex == 2)
											{
												wall.WallSides[1].Segments.Clear();
											}
											// Moving side 2's start empties other's side 1; moving
											// its end below empties side 3 instead.
											other.WallSides[1].Segments.Clear();
											break;
										}
										// The last segment of side 2 is used only when the
										// crossing lies in that edge's own direction from its p1;
										// its p2 then moves to the crossing.
										frontEdge = GetTopBottomSegment(other, 2, false);
										crossIntersection = Intersection2.IntersectionTwoLines(oppositeEnd.p1, oppositeEnd.p2, frontEdge.p1, frontEdge.p2);
										if (!(crossIntersection.Hit && crossIntersection.Type == Intersection2.LineIntersectionType.CrossIntersection && frontEdge.p2.SubtractNormalized(frontEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(frontEdge.p1), Tolerance)))
										{
											break;
										}
										frontEdge.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
										oppositeEnd.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
										if (sideIndex == 0)
										{
											wall.WallSides[3].Segments.Clear();
										}
										if (sideIndex == 2)
										{
											wall.WallSides[1].Segments.Clear();
										}
										other.WallSides[3].Segments.Clear();
										break;
									}
									// On side 2, side 0's first and last segments serve as end
									// edges, as in the finish branch below.
									WallSegment backEdge = GetTopBottomSegment(other, 0, true);
									// Moving side 0's first segment start empties other's side 3;
									// moving its last segment end below empties side 1.
									crossIntersection = Intersection2.IntersectionTwoLines(oppositeEnd.p1, oppositeEnd.p2, backEdge.p1, backEdge.p2);
									if (!crossIntersection.Hit || crossIntersection.Type != Intersection2.LineIntersectionType.CrossIntersection)
									{
										break;
									}
									if (!backEdge.p2.SubtractNormalized(backEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(backEdge.p1), Tolerance))
									{
										backEdge.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
										oppositeEnd.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
										LinkSegments(oppositeEnd, backEdge);
										if (sideIndex == 0)
										{
											wall.WallSides[3].Segments.Clear();
										}
										if (sideIndex == 2)
										{
											wall.WallSides[1].Segments.Clear();
										}
										other.WallSides[3].Segments.Clear();
										break;
									}
									backEdge = GetTopBottomSegment(other, 0, false);
									crossIntersection = Intersection2.IntersectionTwoLines(oppositeEnd.p1, oppositeEnd.p2, backEdge.p1, backEdge.p2);
									if (!(crossIntersection.Hit && crossIntersection.Type == Intersection2.LineIntersectionType.CrossIntersection && backEdge.p2.SubtractNormalized(backEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(backEdge.p1), Tolerance)))
									{
										break;
									}
									backEdge.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
									oppositeEnd.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
									if (sideIndex == 0)
									{
										wall.WallSides[3].Segments.Clear();
									}
									if (sideIndex == 2)
									{
										wall.WallSides[1].Segments.Clear();
									}
									other.WallSides[1].Segments.Clear();
									break;
								}
							}
							// The collected segments are removed now that the head and tail pieces
							// replacing them have been appended.
							int removeIndex = 0;
							while (removeIndex < removedSegments.Count)
							{
								other.WallSides[otherSide].Segments.Remove(removedSegments[removeIndex]);
								removeIndex++;
							}
						}
						segmentIndex++;
					}
				}
			}
			else
			{
				// In the end branch the split point is sideEnd.p2, and the pieces swap roles: the
				// tail runs from the split to the segment's end, and the head runs from the
				// segment's start to oppositeStart's crossing.
				if (wall.WallSides[sideIndex].Segments.Count <= 0 | wall.WallSides[oppositeSideIndex].Segments.Count <= 0)
				{
					return false;
				}
				WallSegment sideEnd = GetTopBottomSegment(wall, sideIndex, false);
				WallSegment oppositeStart = GetTopBottomSegment(wall, oppositeSideIndex, true);
				WallSegmentList removedSegments = new WallSegmentList();
				for (int otherSide = 0; otherSide < 4; otherSide += 2)
				{
					int segmentIndex = 0;
					while (segmentIndex < other.WallSides[otherSide].Segments.Count)
					{
						removedSegments.Clear();
						WallSegment segment = other.WallSides[otherSide].Segments[segmentIndex];
						if (IsSplitPoint(wall, other, sideEnd.p2, segment))
						{
							// sideEnd is linked into this tail, so the outline leaves wall and
							// continues along other's face.
							WallSegment tailSegment = new WallSegment(segment);
							tailSegment.p1.CopyValuesFrom(sideEnd.p2);
							if (!Util.NearZero(tailSegment.Length))
							{
								LinkSegments(tailSegment, segment.Next);
								other.WallSides[otherSide].Segments.Add(tailSegment);
								removedSegments.Add(segment);
								LinkSegments(sideEnd, tailSegment);
							}
							result = true;
							Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(oppositeStart.p1, oppositeStart.p2, segment.p1, segment.p2);
							if (intersection.Hit && (intersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_SecondIntersectionOnJunction || intersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_FirstIntersectionOnJunction))
							{
								// Example: segment (0,0)–(10,0) with split (6,0) and crossing
								// (4,0) leaves head (0,0)–(4,0) leading into oppositeStart and
								// tail (6,0)–(10,0) following sideEnd.
								WallSegment headSegment = new WallSegment(segment);
								headSegment.p2.CopyValuesFrom(intersection.IntersectionPoint);
								if (!Util.NearZero(headSegment.Length))
								{
									LinkSegments(segment.Previous, headSegment);
									other.WallSides[otherSide].Segments.Add(headSegment);
									LinkSegments(headSegment, oppositeStart);
								}
								removedSegments.Add(segment);
								// oppositeStart.p1 moves to the crossing even when the head is too
								// short to be added.
								oppositeStart.p1.CopyValuesFrom(intersection.IntersectionPoint);
								// Empties side 1 for sideIndex 0 and side 3 for sideIndex 2, the
								// side lying between sideEnd and oppositeStart.
								if (sideIndex == 0)
								{
									wall.WallSides[1].Segments.Clear();
								}
								if (sideIndex == 2)
								{
									wall.WallSides[3].Segments.Clear();
								}
							}
							else
							{
								// Same fallback scan as in the start branch, except that it moves
								// oppositeStart.p1 and builds a head piece ending at the crossing.
								int crossIndex = 0;
								while (crossIndex < other.WallSides[otherSide].Segments.Count)
								{
									WallSegment crossSegment = other.WallSides[otherSide].Segments[crossIndex];
									Intersection2.LineIntersectionResult crossIntersection = Intersection2.IntersectionTwoLines(oppositeStart.p1, oppositeStart.p2, crossSegment.p1, crossSegment.p2);
									if (crossIntersection.Hit && (crossIntersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_SecondIntersectionOnJunction || crossIntersection.Type == Intersection2.LineIntersectionType.First_CrossesSecond_FirstIntersectionOnJunction))
									{
										WallSegment crossHead = new WallSegment(crossSegment);
										crossHead.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
										if (!Util.NearZero(crossHead.Length))
										{
											LinkSegments(crossSegment.Previous, crossHead);
											other.WallSides[otherSide].Segments.Add(crossHead);
											LinkSegments(crossHead, oppositeStart);
										}
										removedSegments.Add(segment);
										removedSegments.Add(crossSegment);
										oppositeStart.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
										if (sideIndex == 0)
										{
											wall.WallSides[1].Segments.Clear();
										}
										if (sideIndex == 2)
										{
											wall.WallSides[3].Segments.Clear();
										}
										crossIndex = other.WallSides[otherSide].Segments.Count;
										continue;
									}
									// On face 0 the fallback again uses the end segments of
									// other's side 2, emptying side 1 when the first one's p1
									// moves and side 3 when the last one's p2 moves.
									if (otherSide == 0)
									{
										WallSegment frontEdge = GetTopBottomSegment(other, 2, true);
										crossIntersection = Intersection2.IntersectionTwoLines(oppositeStart.p1, oppositeStart.p2, frontEdge.p1, frontEdge.p2);
										if (!crossIntersection.Hit || crossIntersection.Type != Intersection2.LineIntersectionType.CrossIntersection)
										{
											break;
										}
										if (!frontEdge.p2.SubtractNormalized(frontEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(frontEdge.p1), Tolerance))
										{
											frontEdge.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
											oppositeStart.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
											if (sideIndex == 0)
											{
												wall.WallSides[1].Segments.Clear();
											}
											if (sideIndex == 2)
											{
												wall.WallSides[3].Segments.Clear();
											}
											other.WallSides[1].Segments.Clear();
											break;
										}
										frontEdge = GetTopBottomSegment(other, 2, false);
										crossIntersection = Intersection2.IntersectionTwoLines(oppositeStart.p1, oppositeStart.p2, frontEdge.p1, frontEdge.p2);
										if (!(crossIntersection.Hit && crossIntersection.Type == Intersection2.LineIntersectionType.CrossIntersection && frontEdge.p2.SubtractNormalized(frontEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(frontEdge.p1), Tolerance)))
										{
											break;
										}
										frontEdge.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
										oppositeStart.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
										LinkSegments(frontEdge, oppositeStart);
										if (sideIndex == 0)
										{
											wall.WallSides[1].Segments.Clear();
										}
										if (sideIndex == 2)
										{
											wall.WallSides[3].Segments.Clear();
										}
										other.WallSides[3].Segments.Clear();
										break;
									}
									// On face 2 the fallback uses side 0's first and last segments
									// and empties the same cap sides as in the start branch.
									WallSegment backEdge = GetTopBottomSegment(other, 0, true);
									crossIntersection = Intersection2.IntersectionTwoLines(oppositeStart.p1, oppositeStart.p2, backEdge.p1, backEdge.p2);
									if (!crossIntersection.Hit || crossIntersection.Type != Intersection2.LineIntersectionType.CrossIntersection)
									{
										break;
									}
									if (!backEdge.p2.SubtractNormalized(backEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(backEdge.p1), Tolerance))
									{
										backEdge.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
										oppositeStart.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
										if (sideIndex == 0)
										{
											wall.WallSides[1].Segments.Clear();
										}
										if (sideIndex == 2)
										{
											wall.WallSides[3].Segments.Clear();
										}
										other.WallSides[3].Segments.Clear();
										break;
									}
									backEdge = GetTopBottomSegment(other, 0, false);
									crossIntersection = Intersection2.IntersectionTwoLines(oppositeStart.p1, oppositeStart.p2, backEdge.p1, backEdge.p2);
									if (!(crossIntersection.Hit && crossIntersection.Type == Intersection2.LineIntersectionType.CrossIntersection && backEdge.p2.SubtractNormalized(backEdge.p1).NearEqual(crossIntersection.IntersectionPoint.SubtractNormalized(backEdge.p1), Tolerance)))
									{
										break;
									}
									backEdge.p2.CopyValuesFrom(crossIntersection.IntersectionPoint);
									oppositeStart.p1.CopyValuesFrom(crossIntersection.IntersectionPoint);
									LinkSegments(backEdge, oppositeStart);
									if (sideIndex == 0)
									{
										wall.WallSides[1].Segments.Clear();
									}
									if (sideIndex == 2)
									{
										wall.WallSides[3].Segments.Clear();
									}
									other.WallSides[1].Segments.Clear();
									break;
								}
							}
							int removeIndex = 0;
							while (removeIndex < removedSegments.Count)
							{
								other.WallSides[otherSide].Segments.Remove(removedSegments[removeIndex]);
								removeIndex++;
							}
						}
						segmentIndex++;
					}
				}
			}
			// result is false only when no split point was found, and in that case nothing was
			// changed, so the sort is skipped.
			if (!result)
			{
				return result;
			}
			// wall's lists receive no new pieces here, so only other's four sides are sorted.
			for (int side = 0; side < 4; side++)
			{
				// Splits append new pieces at the end of the list. Sorting puts each side's
				// segments back in order along the wall, so GetTopBottomSegment's first and last picks stay valid.
				other.WallSides[side].Segments.Sort(new WallSegmentComparer());
			}
			return result;
		}

		/// <summary>
		/// Tries the joins in a fixed order and stops at the first that returns true: end caps
		/// before side splits, the pair (0,2) before (2,0), start before end. Each attempt that
		/// returns false has changed nothing, so every attempt starts from the same outline until
		/// one succeeds.
		/// </summary>
		private static bool TryJoinWalls(BaseWall wall, BaseWall other)
		{
			if (TryJoinAtEndCap(wall, other, 0, 2, true))
			{
				return true;
			}
			if (TryJoinAtEndCap(wall, other, 2, 0, true))
			{
				return true;
			}
			if (TryJoinAtEndCap(wall, other, 0, 2, false))
			{
				return true;
			}
			if (TryJoinAtEndCap(wall, other, 2, 0, false))
			{
				return true;
			}
			if (TryJoinAtSide(wall, other, 0, 2, true))
			{
				return true;
			}
			if (TryJoinAtSide(wall, other, 2, 0, true))
			{
				return true;
			}
			if (TryJoinAtSide(wall, other, 0, 2, false))
			{
				return true;
			}
			if (TryJoinAtSide(wall, other, 2, 0, false))
			{
				return true;
			}
			return false;
		}
		/// <summary>
		/// Merges two overlapping wall ends. The end of wall named by location must lie wholly
		/// inside other's outline, with Beginning using corners 0 and 3 and End using corners 1 and
		/// 2. At least one corner of other's end named by otherLocation must lie inside wall's
		/// outline. Each face end of wall is then cut to a face end of other and linked across, and
		/// both end caps are emptied. Any other combination returns false with nothing changed.
		/// </summary>
		private static bool TryJoinOverlappingEnds(BaseWall wall, IntersectionLocation location, BaseWall other, IntersectionLocation otherLocation)
		{
			WallSegment wallSide0 = null;
			WallSegment wallSide2 = null;
			WallSegment otherSide0 = null;
			WallSegment otherSide2 = null;
			switch (location)
			{
			case IntersectionLocation.Beginning:
				// Both start corners of wall must be inside; if either is outside the method
				// returns false before otherLocation is checked.
				if (!other.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[0]) || !other.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[3]))
				{
					return false;
				}
				switch (otherLocation)
				{
				case IntersectionLocation.Beginning:
					// Only one of other's start corners has to lie inside wall's outline.
					if (wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[0]) || wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[3]))
					{
						wallSide0 = GetTopBottomSegment(wall, 0, true);
						wallSide2 = GetTopBottomSegment(wall, 2, false);
						otherSide0 = GetTopBottomSegment(other, 0, true);
						otherSide2 = GetTopBottomSegment(other, 2, false);
						// Two start ends pair crosswise: wall's side 0 start meets other's side 2
						// end, and wall's side 2 end meets other's side 0 start.
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(wallSide0.p1, wallSide0.p2, otherSide2.p1, otherSide2.p2);
						wallSide0.p1.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide2.p2.CopyValuesFrom(intersection.IntersectionPoint);
						LinkSegments(otherSide2, wallSide0);
						intersection = Intersection2.IntersectionTwoLines(wallSide2.p1, wallSide2.p2, otherSide0.p1, otherSide0.p2);
						wallSide2.p2.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide0.p1.CopyValuesFrom(intersection.IntersectionPoint);
						LinkSegments(wallSide2, otherSide0);
						// Side 3 is the start cap on both walls, so both are emptied.
						wall.WallSides[3].Segments.Clear();
						other.WallSides[3].Segments.Clear();
						return true;
					}
					break;
				case IntersectionLocation.End:
					if (wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[1]) || wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[2]))
					{
						wallSide0 = GetTopBottomSegment(wall, 0, true);
						wallSide2 = GetTopBottomSegment(wall, 2, false);
						otherSide0 = GetTopBottomSegment(other, 0, false);
						otherSide2 = GetTopBottomSegment(other, 2, true);
						// other's end against wall's start pairs same sides: side 0 with side 0,
						// and side 2 with side 2.
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(wallSide0.p1, wallSide0.p2, otherSide0.p1, otherSide0.p2);
						wallSide0.p1.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide0.p2.CopyValuesFrom(intersection.IntersectionPoint);
						LinkSegments(otherSide0, wallSide0);
						intersection = Intersection2.IntersectionTwoLines(wallSide2.p1, wallSide2.p2, otherSide2.p1, otherSide2.p2);
						wallSide2.p2.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide2.p1.CopyValuesFrom(intersection.IntersectionPoint);
						// This links wallSide2 to otherSide2, the segment just trimmed.
						LinkSegments(wallSide2, otherSide2);
						// wall's start cap (side 3) and other's end cap (side 1) are emptied.
						wall.WallSides[3].Segments.Clear();
						other.WallSides[1].Segments.Clear();
						return true;
					}
					break;
				}
				break;
			case IntersectionLocation.End:
				if (!other.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[1]) || !other.TopViewEdgesIntersected.IsPointInside(wall.TopViewEdgesIntersected[2]))
				{
					return false;
				}
				switch (otherLocation)
				{
				case IntersectionLocation.Beginning:
					if (wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[0]) || wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[3]))
					{
						wallSide0 = GetTopBottomSegment(wall, 0, false);
						wallSide2 = GetTopBottomSegment(wall, 2, true);
						otherSide0 = GetTopBottomSegment(other, 0, true);
						otherSide2 = GetTopBottomSegment(other, 2, false);
						// wall's end against other's start pairs same sides again: other's side 2
						// leads into wall's side 2, and wall's side 0 leads into other's side 0,
						// after which both cap sides are emptied.
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(wallSide2.p1, wallSide2.p2, otherSide2.p1, otherSide2.p2);
						wallSide2.p1.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide2.p2.CopyValuesFrom(intersection.IntersectionPoint);
						LinkSegments(otherSide2, wallSide2);
						intersection = Intersection2.IntersectionTwoLines(wallSide0.p1, wallSide0.p2, otherSide0.p1, otherSide0.p2);
						wallSide0.p2.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide0.p1.CopyValuesFrom(intersection.IntersectionPoint);
						LinkSegments(wallSide0, otherSide0);
						wall.WallSides[1].Segments.Clear();
						other.WallSides[3].Segments.Clear();
						return true;
					}
					break;
				case IntersectionLocation.End:
					if (wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[1]) || wall.TopViewEdgesIntersected.IsPointInside(other.TopViewEdgesIntersected[2]))
					{
						wallSide0 = GetTopBottomSegment(wall, 0, false);
						wallSide2 = GetTopBottomSegment(wall, 2, true);
						otherSide0 = GetTopBottomSegment(other, 0, false);
						otherSide2 = GetTopBottomSegment(other, 2, true);
						// Two end ends pair crosswise: other's side 0 leads into wall's side 2,
						// and wall's side 0 into other's side 2; both side 1 caps are emptied.
						Intersection2.LineIntersectionResult intersection = Intersection2.IntersectionTwoLines(wallSide2.p1, wallSide2.p2, otherSide0.p1, otherSide0.p2);
						wallSide2.p1.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide0.p2.CopyValuesFrom(intersection.IntersectionPoint);
						LinkSegments(otherSide0, wallSide2);
						intersection = Intersection2.IntersectionTwoLines(wallSide0.p1, wallSide0.p2, otherSide2.p1, otherSide2.p2);
						wallSide0.p2.CopyValuesFrom(intersection.IntersectionPoint);
						otherSide2.p1.CopyValuesFrom(intersection.IntersectionPoint);
						LinkSegments(wallSide0, otherSide2);
						wall.WallSides[1].Segments.Clear();
						other.WallSides[1].Segments.Clear();
						return true;
					}
					break;
				}
				break;
			}
			return false;
		}
		/// <summary>
		/// Finds the first non-empty side of wall on which one of other's four corners lies,
		/// scanning sides 0 to 3 and corners 0 to 3. Each side is tested as the straight span from
		/// its first segment's p1 to its last segment's p2, not segment by segment. Example: side 0
		/// running (0,0) to (10,0) with other's corner 2 at (4,0) gives sideIndex 0 and cornerIndex
		/// 2. With no match both outputs stay -1 and the result is false.
		/// </summary>
		private static bool FindCornerOnSide(BaseWall wall, BaseWall other, out int sideIndex, out int cornerIndex)
		{
			sideIndex = -1;
			cornerIndex = -1;
			for (int side = 0; side < 4; side++)
			{
				if (wall.WallSides[side].Segments.Count > 0)
				{
					WallSegment firstSegment = GetTopBottomSegment(wall, side, true);
					WallSegment lastSegment = GetTopBottomSegment(wall, side, false);
					for (int corner = 0; corner < 4; corner++)
					{
						if (other.TopViewEdgesIntersected.Points[corner].OnLineSegment(firstSegment.p1, lastSegment.p2))
						{
							sideIndex = side;
							cornerIndex = corner;
							return true;
						}
					}
				}
			}
			return false;
		}


	}


}
