/*
 * Joins two walls where they meet in plan view by reshaping and relinking their side segments.
 * Each wall carries four points in TopViewEdgesIntersected, read as two edges (0–1 and 2–3), and
 * per-side segment lists in WallSides. The caller's IntersectionLocation values pick which end of
 * each wall takes part. IntersectParallelEnds runs its nested containment tests for walls with
 * equal or opposite direction. IntersectNonParallelEnds snaps coinciding corners or intersects
 * matching side lines, inserts any end segments it had to create, and clears one side's segments
 * per wall. Both methods change the segment points and lists in place.
 */
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
namespace Brivelin.CyAEC.Elements.Wall
{
	public sealed partial class WallIntersector
	{
		/// <summary>
		/// Returns true only when the two walls are parallel (same or opposite direction within the
		/// tolerance WallIntersector.Tolerance) and every containment check on the meeting corners passes;
		/// in that case the matching side segments have been reshaped and relinked. Returns false
		/// without changing anything when any check fails, so callers can fall back to IntersectNonParallelEnds.
		/// </summary>
		private static bool IntersectParallelEnds(BaseWall firstWall, IntersectionLocation firstLocation, BaseWall secondWall, IntersectionLocation secondLocation)
		{
			// A same-direction match skips the inverted test. Example: (1,0) and (-1,0) fail here,
			// but inverting the second gives (1,0), so the walls still count as parallel.
			if (!firstWall.Direction.NearEqual(secondWall.Direction, WallIntersector.Tolerance))
			{
				// Only this explicit Tolerance is used for directions. The corner tests below use
				// OnLineSegment with the flag false, and the non-parallel method uses NearEqual
				// without a tolerance argument.
				if (!firstWall.Direction.NearEqual(secondWall.Direction.Inverted(), WallIntersector.Tolerance))
				{
					return false;
				}
			}
			// Each branch fills only two of these four, one segment per wall. "End" or "Start"
			// records whether the segment came from index 1 or index 3 in the GetTopBottomSegment
			// calls below.
			WallSegment firstEndSegment = null;
			WallSegment secondEndSegment = null;
			WallSegment firstStartSegment = null;
			WallSegment secondStartSegment = null;
			// Location values other than Beginning and End match none of the branches and fall
			// through to the final return false.
			if (firstLocation != IntersectionLocation.Beginning)
			{
				if (firstLocation == IntersectionLocation.End)
				{
					if (secondLocation != IntersectionLocation.Beginning)
					{
						if (secondLocation == IntersectionLocation.End)
						{
							// End meets End. First test corner 1 of the first wall against the
							// second wall's 0–1 edge. When that fails, the else-if tries corner 2
							// against the 2–3 edge, so only one pairing is ever tried per call.
							if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
							{
								// At the End location, every branch takes the end segment from
								// index 1 with flag true. If either lookup returns null, the
								// nested ifs fall through to return false.
								firstEndSegment = WallIntersector.GetTopBottomSegment(firstWall, 1, true);
								secondEndSegment = WallIntersector.GetTopBottomSegment(secondWall, 1, true);
								if (firstEndSegment != null && secondEndSegment != null)
								{
									// Containment has to hold both ways: each end segment's p1
									// must lie on the other wall's same-numbered edge before any
									// side segment is fetched.
									if (firstEndSegment.p1.OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
									{
										if (secondEndSegment.p1.OnLineSegment(firstWall.TopViewEdgesIntersected[0], firstWall.TopViewEdgesIntersected[1], false))
										{
											// The side segments for the 0–1 corner come from index
											// 0 with flag false. The 2–3 corner uses index 2 with
											// flag true.
											WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 0, false);
											WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 0, false);
											if (firstSideSegment != null && secondSideSegment != null)
											{
												// These two guards run before any point is copied. A
												// failed check returns false with the segments
												// untouched, which the fallback to the non-parallel
												// method depends on.
												if (!firstWall.TopViewEdgesIntersected[1].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
												{
													return false;
												}
												if (!secondWall.TopViewEdgesIntersected[1].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
												{
													return false;
												}
												// The two copies cross over. Each wall's side
												// segment gets its p2 from the other wall's end
												// segment, so the sides meet exactly at the other
												// wall's end points.
												firstSideSegment.p2.CopyValuesFrom(secondEndSegment.p1);
												secondSideSegment.p2.CopyValuesFrom(firstEndSegment.p1);
												// In the p2 branches the side segment goes first in
												// LinkSegments, and in the p1 branches it goes
												// second. This follows which point of the side was
												// just overwritten.
												WallIntersector.LinkSegments(firstSideSegment, secondEndSegment);
												WallIntersector.LinkSegments(secondSideSegment, firstEndSegment);
												return true;
											}
										}
									}
								}
							}
							else if (firstWall.TopViewEdgesIntersected[2].OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
							{
								// Mirror of the 0–1 case on the 2–3 edge. Here p2 of the end
								// segments is tested, and the side segments are later changed at
								// p1 rather than p2.
								firstEndSegment = WallIntersector.GetTopBottomSegment(firstWall, 1, true);
								secondEndSegment = WallIntersector.GetTopBottomSegment(secondWall, 1, true);
								if (firstEndSegment != null && secondEndSegment != null)
								{
									if (firstEndSegment.p2.OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
									{
										if (secondEndSegment.p2.OnLineSegment(firstWall.TopViewEdgesIntersected[2], firstWall.TopViewEdgesIntersected[3], false))
										{
											WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 2, true);
											WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 2, true);
											if (firstSideSegment != null && secondSideSegment != null)
											{
												if (!firstWall.TopViewEdgesIntersected[2].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
												{
													return false;
												}
												if (!secondWall.TopViewEdgesIntersected[2].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
												{
													return false;
												}
												// Since p1 of each side segment now coincides with
												// the other wall's end segment p2, the end segment
												// is passed first to LinkSegments below.
												firstSideSegment.p1.CopyValuesFrom(secondEndSegment.p2);
												secondSideSegment.p1.CopyValuesFrom(firstEndSegment.p2);
												WallIntersector.LinkSegments(firstEndSegment, secondSideSegment);
												WallIntersector.LinkSegments(secondEndSegment, firstSideSegment);
												return true;
											}
										}
									}
								}
							}
						}
					}
					else
					{
						// End meets Beginning. The first wall's corner 1 is tested against the
						// second wall's 2–3 edge, not its 0–1 edge, because the opposite direction
						// swaps which edge lines up.
						if (firstWall.TopViewEdgesIntersected[1].OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
						{
							firstEndSegment = WallIntersector.GetTopBottomSegment(firstWall, 1, true);
							// At the Beginning location the start segment comes from index 3 with
							// flag true. This pairing applies to every branch of the method.
							secondStartSegment = WallIntersector.GetTopBottomSegment(secondWall, 3, true);
							if (firstEndSegment != null && secondStartSegment != null)
							{
								if (firstEndSegment.p1.OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
								{
									// The edges swap between the two checks. The first end segment
									// is tested on the second wall's 2–3 edge, and the second
									// start segment on the first wall's 0–1 edge.
									if (secondStartSegment.p1.OnLineSegment(firstWall.TopViewEdgesIntersected[0], firstWall.TopViewEdgesIntersected[1], false))
									{
										WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 0, false);
										// The side indices follow the same crossing: index 0 for
										// the first wall and index 2 for the second, both with
										// flag false, because both sides are changed at p2.
										WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 2, false);
										if (firstSideSegment != null && secondSideSegment != null)
										{
											if (!firstWall.TopViewEdgesIntersected[1].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
											{
												return false;
											}
											// The second wall contributes corner 3 here, which is
											// the corner of its 2–3 edge that lies at its start.
											if (!secondWall.TopViewEdgesIntersected[3].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
											{
												return false;
											}
											// Same crossover as in End/End: each side's p2 takes
											// the other wall's joining segment's p1, and then each
											// side links to that segment.
											firstSideSegment.p2.CopyValuesFrom(secondStartSegment.p1);
											secondSideSegment.p2.CopyValuesFrom(firstEndSegment.p1);
											WallIntersector.LinkSegments(firstSideSegment, secondStartSegment);
											WallIntersector.LinkSegments(secondSideSegment, firstEndSegment);
											return true;
										}
									}
								}
							}
						}
						else
						{
							// Alternative for End/Beginning: the first wall's corner 2 on the
							// second wall's 0–1 edge, with p2 points tested and side segments
							// changed at p1.
							if (firstWall.TopViewEdgesIntersected[2].OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
							{
								firstEndSegment = WallIntersector.GetTopBottomSegment(firstWall, 1, true);
								secondStartSegment = WallIntersector.GetTopBottomSegment(secondWall, 3, true);
								if (firstEndSegment != null && secondStartSegment != null)
								{
									if (firstEndSegment.p2.OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
									{
										if (secondStartSegment.p2.OnLineSegment(firstWall.TopViewEdgesIntersected[2], firstWall.TopViewEdgesIntersected[3], false))
										{
											WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 2, true);
											// The second wall's side comes from index 0 with flag
											// true. In the p1-modifying branches the flag is true,
											// and in the p2-modifying branches it is false.
											WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 0, true);
											if (firstSideSegment != null && secondSideSegment != null)
											{
												if (!firstWall.TopViewEdgesIntersected[2].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
												{
													return false;
												}
												if (!secondWall.TopViewEdgesIntersected[0].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
												{
													return false;
												}
												// p1 of both side segments is overwritten. The start
												// or end segment is then passed first to
												// LinkSegments, matching the other p1 branches.
												firstSideSegment.p1.CopyValuesFrom(secondStartSegment.p2);
												secondSideSegment.p1.CopyValuesFrom(firstEndSegment.p2);
												WallIntersector.LinkSegments(secondStartSegment, firstSideSegment);
												WallIntersector.LinkSegments(firstEndSegment, secondSideSegment);
												return true;
											}
										}
									}
								}
							}
						}
					}
				}
			}
			else
			{
				// The first wall joins at its Beginning. Its start segment (index 3) and corners 0
				// and 3 replace the end segment and corners 1 and 2 used above.
				if (secondLocation != IntersectionLocation.Beginning)
				{
					if (secondLocation == IntersectionLocation.End)
					{
						// Beginning meets End: the first wall's corner 0 is tested against the
						// second wall's 2–3 edge, which gives the same crossed-edge pattern as
						// End/Beginning seen from the other wall.
						if (firstWall.TopViewEdgesIntersected[0].OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
						{
							firstStartSegment = WallIntersector.GetTopBottomSegment(firstWall, 3, true);
							secondEndSegment = WallIntersector.GetTopBottomSegment(secondWall, 1, true);
							if (firstStartSegment != null && secondEndSegment != null)
							{
								if (firstStartSegment.p2.OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
								{
									if (secondEndSegment.p2.OnLineSegment(firstWall.TopViewEdgesIntersected[0], firstWall.TopViewEdgesIntersected[1], false))
									{
										// Corner 0 pairs with side index 0 with flag true, so the
										// side segments are changed at p1.
										WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 0, true);
										WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 2, true);
										if (firstSideSegment != null && secondSideSegment != null)
										{
											if (!firstWall.TopViewEdgesIntersected[0].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
											{
												return false;
											}
											if (!secondWall.TopViewEdgesIntersected[2].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
											{
												return false;
											}
											// Each side's p1 takes the other wall's joining
											// segment p2. LinkSegments then puts the joining
											// segment first.
											firstSideSegment.p1.CopyValuesFrom(secondEndSegment.p2);
											secondSideSegment.p1.CopyValuesFrom(firstStartSegment.p2);
											WallIntersector.LinkSegments(firstStartSegment, secondSideSegment);
											WallIntersector.LinkSegments(secondEndSegment, firstSideSegment);
											return true;
										}
									}
								}
							}
						}
						else
						{
							// Alternative: the first wall's corner 3 on the second wall's 0–1
							// edge. p1 points are tested and the sides are changed at p2.
							if (firstWall.TopViewEdgesIntersected[3].OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
							{
								firstStartSegment = WallIntersector.GetTopBottomSegment(firstWall, 3, true);
								secondEndSegment = WallIntersector.GetTopBottomSegment(secondWall, 1, true);
								if (firstStartSegment != null && secondEndSegment != null)
								{
									if (firstStartSegment.p1.OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
									{
										if (secondEndSegment.p1.OnLineSegment(firstWall.TopViewEdgesIntersected[2], firstWall.TopViewEdgesIntersected[3], false))
										{
											// Index 2 for the first wall and 0 for the second,
											// both with flag false, as in the other p2 branches.
											WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 2, false);
											WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 0, false);
											if (firstSideSegment != null && secondSideSegment != null)
											{
												if (!firstWall.TopViewEdgesIntersected[3].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
												{
													return false;
												}
												if (!secondWall.TopViewEdgesIntersected[1].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
												{
													return false;
												}
												// The overwritten point is p2 here, so each side
												// segment leads in its LinkSegments call.
												firstSideSegment.p2.CopyValuesFrom(secondEndSegment.p1);
												secondSideSegment.p2.CopyValuesFrom(firstStartSegment.p1);
												WallIntersector.LinkSegments(firstSideSegment, secondEndSegment);
												WallIntersector.LinkSegments(secondSideSegment, firstStartSegment);
												return true;
											}
										}
									}
								}
							}
						}
					}
				}
				else
				{
					// Both walls join at their Beginning. Corner 0 of the first wall is tested on
					// the second wall's 0–1 edge, so the same-numbered edges line up.
					if (firstWall.TopViewEdgesIntersected[0].OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
					{
						firstStartSegment = WallIntersector.GetTopBottomSegment(firstWall, 3, true);
						secondStartSegment = WallIntersector.GetTopBottomSegment(secondWall, 3, true);
						if (firstStartSegment != null && secondStartSegment != null)
						{
							if (firstStartSegment.p2.OnLineSegment(secondWall.TopViewEdgesIntersected[0], secondWall.TopViewEdgesIntersected[1], false))
							{
								// Both start segments use p2 here. The second wall's start segment
								// must reach the first wall's 0–1 edge, mirroring the test just
								// above.
								if (secondStartSegment.p2.OnLineSegment(firstWall.TopViewEdgesIntersected[0], firstWall.TopViewEdgesIntersected[1], false))
								{
									WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 0, true);
									WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 0, true);
									if (firstSideSegment != null && secondSideSegment != null)
									{
										if (!firstWall.TopViewEdgesIntersected[0].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
										{
											return false;
										}
										if (!secondWall.TopViewEdgesIntersected[0].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
										{
											return false;
										}
										// The order of the two copies does not matter, because
										// each reads from a start segment and writes to a
										// different side segment.
										secondSideSegment.p1.CopyValuesFrom(firstStartSegment.p2);
										firstSideSegment.p1.CopyValuesFrom(secondStartSegment.p2);
										WallIntersector.LinkSegments(firstStartSegment, secondSideSegment);
										WallIntersector.LinkSegments(secondStartSegment, firstSideSegment);
										return true;
									}
								}
							}
						}
					}
					else
					{
						// Alternative for Beginning/Beginning: corner 3 on the 2–3 edge, with p1
						// of the start segments tested and p2 of the side segments overwritten.
						if (firstWall.TopViewEdgesIntersected[3].OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
						{
							firstStartSegment = WallIntersector.GetTopBottomSegment(firstWall, 3, true);
							secondStartSegment = WallIntersector.GetTopBottomSegment(secondWall, 3, true);
							if (firstStartSegment != null && secondStartSegment != null)
							{
								if (firstStartSegment.p1.OnLineSegment(secondWall.TopViewEdgesIntersected[2], secondWall.TopViewEdgesIntersected[3], false))
								{
									if (secondStartSegment.p1.OnLineSegment(firstWall.TopViewEdgesIntersected[2], firstWall.TopViewEdgesIntersected[3], false))
									{
										WallSegment firstSideSegment = WallIntersector.GetTopBottomSegment(firstWall, 2, false);
										WallSegment secondSideSegment = WallIntersector.GetTopBottomSegment(secondWall, 2, false);
										if (firstSideSegment != null && secondSideSegment != null)
										{
											// Corner 3 of each wall must lie on the other wall's
											// side segment. A failure returns false before either
											// p2 is written.
											if (!firstWall.TopViewEdgesIntersected[3].OnLineSegment(secondSideSegment.p1, secondSideSegment.p2, false))
											{
												return false;
											}
											if (!secondWall.TopViewEdgesIntersected[3].OnLineSegment(firstSideSegment.p1, firstSideSegment.p2, false))
											{
												return false;
											}
											// Each side's p2 takes the other wall's start segment
											// p1. The sides are then linked first, as in every p2
											// branch.
											secondSideSegment.p2.CopyValuesFrom(firstStartSegment.p1);
											firstSideSegment.p2.CopyValuesFrom(secondStartSegment.p1);
											WallIntersector.LinkSegments(firstSideSegment, secondStartSegment);
											WallIntersector.LinkSegments(secondSideSegment, firstStartSegment);
											return true;
										}
									}
								}
							}
						}
					}
				}
			}
			// Reached when a corner or containment test fails, a segment lookup returns null, or a
			// location is neither Beginning nor End. Apart from the segment lookups, none of the
			// side segment points or links have been changed on this path.
			return false;
		}
		/// <summary>
		/// Joins two wall ends that are not parallel. For each location pair it first checks two
		/// corner-coincidence patterns. Each pattern snaps one side of each wall to an existing
		/// corner point and returns. If neither pattern holds, it intersects two pairs of side
		/// lines and moves each pair to its crossing point. Every path then clears the segment list
		/// of one side on each wall. Location values other than Beginning and End return without
		/// changes.
		/// </summary>
		private static void IntersectNonParallelEnds(BaseWall firstWall, IntersectionLocation firstLocation, BaseWall secondWall, IntersectionLocation secondLocation)
		{
			WallSegment firstSide1 = null;
			WallSegment firstSide0 = null;
			WallSegment firstSide3 = null;
			WallSegment firstSide2 = null;
			WallSegment secondSide0 = null;
			WallSegment secondSide1 = null;
			WallSegment secondSide2 = null;
			WallSegment secondSide3 = null;
			// This value is reused for both line pairs in a branch. Only Hit and IntersectionPoint
			// are read.
			Intersection2.LineIntersectionResult intersection = default(Intersection2.LineIntersectionResult);
			// These flags mark segments that GetTopBottomSegment could not supply and
			// GetOrCreateEndSegment had to make. Only those segments are passed to
			// InsertEndSegment.
			bool firstCreated = false;
			bool secondCreated = false;
			// Beginning for the first wall is handled entirely inside this switch. End breaks out
			// to the second switch below, which applies the End cases for the first wall.
			switch (firstLocation)
			{
			case IntersectionLocation.Beginning:
				switch (secondLocation)
				{
				case IntersectionLocation.Beginning:
					{
						// First coincidence pattern for Beginning/Beginning, using NearEqual's
						// default tolerance. Example: if first[0] and second[3] both sit at (2,1),
						// and first[1] and second[0] both sit at (2,3), the first clause holds,
						// and so does the whole test.
						if ((firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[3]) && firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[0])) || (firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[0]) && firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[3])))
						{
							// No intersection is computed here. UpdateLine is given an existing
							// point of one segment, here firstSide3.p1, because the corners
							// already coincide.
							firstSide3 = WallIntersector.GetOrCreateEndSegment(firstWall, 3, true);
							secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, false);
							WallIntersector.UpdateLine(secondSide2, firstSide3, firstSide3.p1);
							firstSide1 = WallIntersector.GetOrCreateEndSegment(firstWall, 1, false);
							secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, true);
							WallIntersector.UpdateLine(firstSide1, secondSide0, firstSide1.p2);
							// After snapping, side 2 of the first wall and side 3 of the second
							// are emptied. The mirrored pattern below clears the opposite pair.
							firstWall.WallSides[2].Segments.Clear();
							secondWall.WallSides[3].Segments.Clear();
							return;
						}
						// Same test with the walls' roles swapped. It is only reached when the
						// first pattern failed, so the two snap branches never both run.
						if ((secondWall.TopViewEdgesIntersected[0].NearEqual(firstWall.TopViewEdgesIntersected[3]) && secondWall.TopViewEdgesIntersected[1].NearEqual(firstWall.TopViewEdgesIntersected[0])) || (secondWall.TopViewEdgesIntersected[2].NearEqual(firstWall.TopViewEdgesIntersected[0]) && secondWall.TopViewEdgesIntersected[3].NearEqual(firstWall.TopViewEdgesIntersected[3])))
						{
							firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, true);
							secondSide1 = WallIntersector.GetOrCreateEndSegment(secondWall, 1, false);
							WallIntersector.UpdateLine(secondSide1, firstSide0, secondSide1.p2);
							firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, false);
							secondSide3 = WallIntersector.GetOrCreateEndSegment(secondWall, 3, true);
							WallIntersector.UpdateLine(firstSide2, secondSide3, secondSide3.p1);
							firstWall.WallSides[3].Segments.Clear();
							secondWall.WallSides[2].Segments.Clear();
							return;
						}
						// General case. The flags are reset before each line pair so that a
						// segment created for the first pair is not inserted again in the second.
						firstCreated = false;
						secondCreated = false;
						// An existing segment is preferred. The fallback creates one with the same
						// index and flag so the later InsertEndSegment call can place it.
						firstSide0 = WallIntersector.GetTopBottomSegment(firstWall, 0, true);
						if (firstSide0 == null)
						{
							firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, true);
							firstCreated = true;
						}
						secondSide2 = WallIntersector.GetTopBottomSegment(secondWall, 2, false);
						if (secondSide2 == null)
						{
							secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, false);
							secondCreated = true;
						}
						// When the lines miss (no Hit), both segments keep their geometry. Any
						// segment created here is still inserted below.
						intersection = Intersection2.IntersectionTwoLines(firstSide0, secondSide2);
						if (intersection.Hit)
						{
							WallIntersector.UpdateLine(secondSide2, firstSide0, intersection.IntersectionPoint);
						}
						// Insertion comes after UpdateLine, so a newly created segment enters the
						// wall with the adjusted geometry.
						if (firstCreated)
						{
							WallIntersector.InsertEndSegment(firstSide0, firstWall, 0, true);
						}
						if (secondCreated)
						{
							WallIntersector.InsertEndSegment(secondSide2, secondWall, 2, false);
						}
						// Second pair: side 2 of the first wall against side 0 of the second. The
						// first wall's segment is passed to UpdateLine first here, while the first
						// pair passed the second wall's first.
						firstCreated = false;
						secondCreated = false;
						firstSide2 = WallIntersector.GetTopBottomSegment(firstWall, 2, false);
						if (firstSide2 == null)
						{
							firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, false);
							firstCreated = true;
						}
						secondSide0 = WallIntersector.GetTopBottomSegment(secondWall, 0, true);
						if (secondSide0 == null)
						{
							secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, true);
							secondCreated = true;
						}
						intersection = Intersection2.IntersectionTwoLines(firstSide2, secondSide0);
						if (intersection.Hit)
						{
							WallIntersector.UpdateLine(firstSide2, secondSide0, intersection.IntersectionPoint);
						}
						if (firstCreated)
						{
							WallIntersector.InsertEndSegment(firstSide2, firstWall, 2, false);
						}
						if (secondCreated)
						{
							WallIntersector.InsertEndSegment(secondSide0, secondWall, 0, true);
						}
						// Side 3 is cleared on both walls, unlike the snap branches, which clear
						// one side 2 and one side 3.
						firstWall.WallSides[3].Segments.Clear();
						secondWall.WallSides[3].Segments.Clear();
						return;
					}
				// Beginning of the first wall meets the End of the second. The corner indices and
				// flags on the second wall flip relative to Beginning/Beginning.
				case IntersectionLocation.End:
					{
						// Example: first[0] ≈ second[1] and first[1] ≈ second[2] meets the first
						// clause. first[3] ≈ second[1] with first[2] ≈ second[2] meets the second.
						if ((firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[1]) && firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[2])) || (firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[1]) && firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[2])))
						{
							firstSide3 = WallIntersector.GetOrCreateEndSegment(firstWall, 3, true);
							secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, false);
							WallIntersector.UpdateLine(secondSide0, firstSide3, firstSide3.p1);
							firstSide1 = WallIntersector.GetOrCreateEndSegment(firstWall, 1, false);
							secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, true);
							WallIntersector.UpdateLine(firstSide1, secondSide2, firstSide1.p2);
							firstWall.WallSides[2].Segments.Clear();
							secondWall.WallSides[1].Segments.Clear();
							return;
						}
						if ((secondWall.TopViewEdgesIntersected[3].NearEqual(firstWall.TopViewEdgesIntersected[0]) && secondWall.TopViewEdgesIntersected[2].NearEqual(firstWall.TopViewEdgesIntersected[3])) || (secondWall.TopViewEdgesIntersected[0].NearEqual(firstWall.TopViewEdgesIntersected[0]) && secondWall.TopViewEdgesIntersected[1].NearEqual(firstWall.TopViewEdgesIntersected[3])))
						{
							firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, true);
							secondSide3 = WallIntersector.GetOrCreateEndSegment(secondWall, 3, false);
							// The snap point comes from secondSide3.p2, a point of the second
							// wall's segment, because in this mirrored pattern that wall's corner
							// is used.
							WallIntersector.UpdateLine(secondSide3, firstSide0, secondSide3.p2);
							firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, false);
							secondSide1 = WallIntersector.GetOrCreateEndSegment(secondWall, 1, true);
							WallIntersector.UpdateLine(firstSide2, secondSide1, secondSide1.p1);
							firstWall.WallSides[3].Segments.Clear();
							secondWall.WallSides[0].Segments.Clear();
							return;
						}
						// With no coincidence, the first pair is side 0 on both walls. At the
						// second wall's End, its flag is false where the first wall's is true.
						firstCreated = false;
						secondCreated = false;
						firstSide0 = WallIntersector.GetTopBottomSegment(firstWall, 0, true);
						if (firstSide0 == null)
						{
							firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, true);
							firstCreated = true;
						}
						secondSide0 = WallIntersector.GetTopBottomSegment(secondWall, 0, false);
						if (secondSide0 == null)
						{
							secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, false);
							secondCreated = true;
						}
						// The second wall's segment is passed first to UpdateLine in this pair,
						// the first wall's in the next. Changing that order changes which argument
						// each segment fills.
						intersection = Intersection2.IntersectionTwoLines(firstSide0, secondSide0);
						if (intersection.Hit)
						{
							WallIntersector.UpdateLine(secondSide0, firstSide0, intersection.IntersectionPoint);
						}
						if (firstCreated)
						{
							WallIntersector.InsertEndSegment(firstSide0, firstWall, 0, true);
						}
						if (secondCreated)
						{
							WallIntersector.InsertEndSegment(secondSide0, secondWall, 0, false);
						}
						firstCreated = false;
						secondCreated = false;
						firstSide2 = WallIntersector.GetTopBottomSegment(firstWall, 2, false);
						if (firstSide2 == null)
						{
							firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, false);
							firstCreated = true;
						}
						secondSide2 = WallIntersector.GetTopBottomSegment(secondWall, 2, true);
						if (secondSide2 == null)
						{
							secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, true);
							secondCreated = true;
						}
						intersection = Intersection2.IntersectionTwoLines(firstSide2, secondSide2);
						if (intersection.Hit)
						{
							WallIntersector.UpdateLine(firstSide2, secondSide2, intersection.IntersectionPoint);
						}
						if (firstCreated)
						{
							WallIntersector.InsertEndSegment(firstSide2, firstWall, 2, false);
						}
						if (secondCreated)
						{
							WallIntersector.InsertEndSegment(secondSide2, secondWall, 2, true);
						}
						// This path clears side 3 of the first wall and side 1 of the second.
						firstWall.WallSides[3].Segments.Clear();
						secondWall.WallSides[1].Segments.Clear();
						return;
					}
				// Any secondLocation other than Beginning or End leaves both walls unchanged.
				default:
					return;
				}
			// Falls through to the second switch, which handles the first wall at its End.
			case IntersectionLocation.End:
				break;
			// Unknown first locations return here, so the second switch only ever runs with
			// firstLocation == End.
			default:
				return;
			}
			// In the End cases of the first wall, its side flags are reversed relative to the
			// Beginning cases above. For example, side 0 is taken with false and side 2 with true.
			switch (secondLocation)
			{
			case IntersectionLocation.Beginning:
				// End/Beginning coincidence: first[3] ≈ second[0] with first[2] ≈ second[3], or
				// first[0] ≈ second[0] with first[1] ≈ second[3].
				if ((firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[0]) && firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[3])) || (firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[0]) && firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[3])))
				{
					firstSide3 = WallIntersector.GetOrCreateEndSegment(firstWall, 3, false);
					secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, true);
					WallIntersector.UpdateLine(firstSide3, secondSide0, firstSide3.p2);
					firstSide1 = WallIntersector.GetOrCreateEndSegment(firstWall, 1, true);
					secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, false);
					WallIntersector.UpdateLine(secondSide2, firstSide1, firstSide1.p1);
					// This branch empties side 0 of the first wall and side 3 of the second. The
					// mirrored branch below empties sides 1 and 2.
					firstWall.WallSides[0].Segments.Clear();
					secondWall.WallSides[3].Segments.Clear();
					return;
				}
				if ((secondWall.TopViewEdgesIntersected[0].NearEqual(firstWall.TopViewEdgesIntersected[1]) && secondWall.TopViewEdgesIntersected[1].NearEqual(firstWall.TopViewEdgesIntersected[2])) || (secondWall.TopViewEdgesIntersected[3].NearEqual(firstWall.TopViewEdgesIntersected[1]) && secondWall.TopViewEdgesIntersected[2].NearEqual(firstWall.TopViewEdgesIntersected[2])))
				{
					firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, false);
					secondSide3 = WallIntersector.GetOrCreateEndSegment(secondWall, 3, true);
					WallIntersector.UpdateLine(firstSide0, secondSide3, secondSide3.p1);
					firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, true);
					secondSide1 = WallIntersector.GetOrCreateEndSegment(secondWall, 1, false);
					WallIntersector.UpdateLine(secondSide1, firstSide2, secondSide1.p2);
					firstWall.WallSides[1].Segments.Clear();
					secondWall.WallSides[2].Segments.Clear();
					return;
				}
				// General End/Beginning case. It pairs side 0 with side 0, then side 2 with side
				// 2, and the flags on each pair are opposite.
				firstCreated = false;
				secondCreated = false;
				firstSide0 = WallIntersector.GetTopBottomSegment(firstWall, 0, false);
				if (firstSide0 == null)
				{
					firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, false);
					firstCreated = true;
				}
				secondSide0 = WallIntersector.GetTopBottomSegment(secondWall, 0, true);
				if (secondSide0 == null)
				{
					secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, true);
					secondCreated = true;
				}
				intersection = Intersection2.IntersectionTwoLines(firstSide0, secondSide0);
				if (intersection.Hit)
				{
					WallIntersector.UpdateLine(firstSide0, secondSide0, intersection.IntersectionPoint);
				}
				if (firstCreated)
				{
					// Created segments are inserted with flag true even though they were fetched
					// with flag false. The insert flag is taken as written.
					WallIntersector.InsertEndSegment(firstSide0, firstWall, 0, true);
				}
				if (secondCreated)
				{
					WallIntersector.InsertEndSegment(secondSide0, secondWall, 0, false);
				}
				firstCreated = false;
				secondCreated = false;
				firstSide2 = WallIntersector.GetTopBottomSegment(firstWall, 2, true);
				if (firstSide2 == null)
				{
					firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, true);
					firstCreated = true;
				}
				secondSide2 = WallIntersector.GetTopBottomSegment(secondWall, 2, false);
				if (secondSide2 == null)
				{
					secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, false);
					secondCreated = true;
				}
				intersection = Intersection2.IntersectionTwoLines(firstSide2, secondSide2);
				if (intersection.Hit)
				{
					WallIntersector.UpdateLine(secondSide2, firstSide2, intersection.IntersectionPoint);
				}
				if (firstCreated)
				{
					WallIntersector.InsertEndSegment(firstSide2, firstWall, 2, true);
				}
				if (secondCreated)
				{
					WallIntersector.InsertEndSegment(secondSide2, secondWall, 2, false);
				}
				// The general End/Beginning path clears side 1 of the first wall and side 3 of the
				// second.
				firstWall.WallSides[1].Segments.Clear();
				secondWall.WallSides[3].Segments.Clear();
				return;
			case IntersectionLocation.End:
				// End meets End: first[2] ≈ second[1] with first[3] ≈ second[2], or first[0] ≈
				// second[2] with first[1] ≈ second[1].
				if ((firstWall.TopViewEdgesIntersected[2].NearEqual(secondWall.TopViewEdgesIntersected[1]) && firstWall.TopViewEdgesIntersected[3].NearEqual(secondWall.TopViewEdgesIntersected[2])) || (firstWall.TopViewEdgesIntersected[0].NearEqual(secondWall.TopViewEdgesIntersected[2]) && firstWall.TopViewEdgesIntersected[1].NearEqual(secondWall.TopViewEdgesIntersected[1])))
				{
					firstSide1 = WallIntersector.GetOrCreateEndSegment(firstWall, 1, true);
					secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, false);
					// The second wall's side 0 is updated to firstSide1.p1. The next call updates
					// the first wall's side 3 to its own p2.
					WallIntersector.UpdateLine(secondSide0, firstSide1, firstSide1.p1);
					firstSide3 = WallIntersector.GetOrCreateEndSegment(firstWall, 3, false);
					secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, true);
					WallIntersector.UpdateLine(firstSide3, secondSide2, firstSide3.p2);
					firstWall.WallSides[0].Segments.Clear();
					secondWall.WallSides[1].Segments.Clear();
					return;
				}
				// Mirrored End/End pattern with the walls swapped. The snap points come from the
				// second wall's side 1 and side 3 segments.
				if ((secondWall.TopViewEdgesIntersected[2].NearEqual(firstWall.TopViewEdgesIntersected[1]) && secondWall.TopViewEdgesIntersected[3].NearEqual(firstWall.TopViewEdgesIntersected[2])) || (secondWall.TopViewEdgesIntersected[0].NearEqual(firstWall.TopViewEdgesIntersected[2]) && secondWall.TopViewEdgesIntersected[1].NearEqual(firstWall.TopViewEdgesIntersected[1])))
				{
					firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, false);
					secondSide1 = WallIntersector.GetOrCreateEndSegment(secondWall, 1, true);
					WallIntersector.UpdateLine(firstSide0, secondSide1, secondSide1.p1);
					firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, true);
					secondSide3 = WallIntersector.GetOrCreateEndSegment(secondWall, 3, false);
					WallIntersector.UpdateLine(secondSide3, firstSide2, secondSide3.p2);
					firstWall.WallSides[1].Segments.Clear();
					secondWall.WallSides[0].Segments.Clear();
					return;
				}
				// General End/End case: the first wall's side 0 against the second's side 2, then
				// side 2 against side 0. The two pairs cross sides, as in Beginning/Beginning.
				firstCreated = false;
				secondCreated = false;
				firstSide0 = WallIntersector.GetTopBottomSegment(firstWall, 0, false);
				if (firstSide0 == null)
				{
					firstSide0 = WallIntersector.GetOrCreateEndSegment(firstWall, 0, false);
					firstCreated = true;
				}
				secondSide2 = WallIntersector.GetTopBottomSegment(secondWall, 2, true);
				if (secondSide2 == null)
				{
					secondSide2 = WallIntersector.GetOrCreateEndSegment(secondWall, 2, true);
					secondCreated = true;
				}
				intersection = Intersection2.IntersectionTwoLines(firstSide0, secondSide2);
				if (intersection.Hit)
				{
					WallIntersector.UpdateLine(firstSide0, secondSide2, intersection.IntersectionPoint);
				}
				if (firstCreated)
				{
					WallIntersector.InsertEndSegment(firstSide0, firstWall, 0, false);
				}
				if (secondCreated)
				{
					WallIntersector.InsertEndSegment(secondSide2, secondWall, 2, true);
				}
				firstCreated = false;
				secondCreated = false;
				firstSide2 = WallIntersector.GetTopBottomSegment(firstWall, 2, true);
				if (firstSide2 == null)
				{
					firstSide2 = WallIntersector.GetOrCreateEndSegment(firstWall, 2, true);
					firstCreated = true;
				}
				secondSide0 = WallIntersector.GetTopBottomSegment(secondWall, 0, false);
				if (secondSide0 == null)
				{
					secondSide0 = WallIntersector.GetOrCreateEndSegment(secondWall, 0, false);
					secondCreated = true;
				}
				// The second wall's segment leads in UpdateLine here, the reverse of the first
				// pair above.
				intersection = Intersection2.IntersectionTwoLines(firstSide2, secondSide0);
				if (intersection.Hit)
				{
					WallIntersector.UpdateLine(secondSide0, firstSide2, intersection.IntersectionPoint);
				}
				if (firstCreated)
				{
					WallIntersector.InsertEndSegment(firstSide2, firstWall, 2, true);
				}
				if (secondCreated)
				{
					WallIntersector.InsertEndSegment(secondSide0, secondWall, 0, false);
				}
				// Both walls lose their side 1 segments on this path.
				firstWall.WallSides[1].Segments.Clear();
				secondWall.WallSides[1].Segments.Clear();
				return;
			// Unknown second locations return without touching either wall.
			default:
				return;
			}
		}
	}
}
