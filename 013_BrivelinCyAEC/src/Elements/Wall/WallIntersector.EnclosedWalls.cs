/*
 * Decides which walls are kept or dropped around a given wall during wall intersection, and how
 * wall side segments chain into outlines. RemoveEnclosedWalls prunes a candidate list by comparing
 * the top-view corner quads of a wall with each candidate. It queues removals during several
 * passes and deletes them at the end. GatherConnectedWalls walks recursively through shared
 * junctions to fill a wall list and to record extra intersections on the starting wall.
 * FindNextWallSegment chooses, among segments of listed walls that touch a given segment's end,
 * the one to follow, and LinkSegments joins a chosen pair both ways. Walls named in intersection
 * records are resolved through the owning document by GUID.
 */
using System;
using System.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
    public sealed partial class WallIntersector
	{

		/// <summary>
		/// Removes from baseL the walls that overlap baseC in top view or lie along a parallel
		/// neighbour; baseL is changed in place and nothing is returned. Corners are read by index
		/// 0 to 3 from TopViewEdges and TopViewEdgesIntersected, so each quad needs at least four
		/// points.
		/// </summary>
		private static void RemoveEnclosedWalls(BaseWall baseC, BaseObjectCollList baseL)
		{
			// A null or empty list leaves nothing to prune.
			if (baseL == null || baseL.Count == 0)
			{
				return;
			}
			// Removals are gathered here and applied only after every pass, because baseL is being
			// enumerated throughout; the same wall may be queued more than once.
			BaseObjectCollList baseObjectCollList = new BaseObjectCollList();
			// flag stays true until the second pass has picked a wall; flag2 records whether some
			// listed wall has all four corners inside baseC's intersected outline.
			bool flag = true;
			bool flag2 = false;
			foreach (BaseWall current in baseL)
			{
				if (baseC.TopViewEdgesIntersected.IsPointInside(current.TopViewEdges[0], true, true) && baseC.TopViewEdgesIntersected.IsPointInside(current.TopViewEdges[1], true, true) && baseC.TopViewEdgesIntersected.IsPointInside(current.TopViewEdges[2], true, true) && baseC.TopViewEdgesIntersected.IsPointInside(current.TopViewEdges[3], true, true))
				{
					flag2 = true;
					break;
				}
			}
			if (flag2)
			{
				// Runs only when such an enclosed wall exists. The first wall whose outline meets
				// baseC and also meets another listed wall is queued, and the search then stops,
				// so this pass takes at most one wall.
				foreach (BaseWall current2 in baseL)
				{
					if (WallIntersector.OutlinesMeet(baseC, current2))
					{
						foreach (BaseWall current3 in baseL)
						{
							if (current2 != current3 && WallIntersector.OutlinesMeet(current2, current3))
							{
								baseObjectCollList.Add(current2);
								flag = false;
								break;
							}
						}
						if (!flag)
						{
							break;
						}
					}
				}
			}
			// Third pass, one candidate at a time. A candidate with the same four top-view corners
			// as baseC is queued together with each wall it records as intersected that is also in
			// baseL, and continue skips the remaining tests.
			foreach (BaseWall current4 in baseL)
			{
				if (baseC.TopViewEdges.AllPointsEqual(current4.TopViewEdges, true))
				{
					baseObjectCollList.Add(current4);
					foreach (IntersectionWall intersectionWall in current4.intersectedWalls)
					{
						BaseWall baseWall = baseC.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as BaseWall;
						if (baseWall != null && baseL.Contains(baseWall) && !baseObjectCollList.Contains(baseWall))
						{
							baseObjectCollList.Add(baseWall);
						}
					}
					continue;
				}
				// flag3 is cleared when the quads are joined in one of eight corner arrangements:
				// edge 0-1 or 2-3 of baseC coincides with an edge of current4, either directly or,
				// for the reversed pairings, with baseC's other two corners not inside current4.
				// For example, baseC[0] equal to current4[1] and baseC[1] equal to current4[2]
				// means they share current4's edge 1-2, so no cover test is made.
				bool flag3 = true;
				if (baseC.TopViewEdgesIntersected[0].NearEqual(current4.TopViewEdgesIntersected[1]) && baseC.TopViewEdgesIntersected[1].NearEqual(current4.TopViewEdgesIntersected[2]))
				{
					flag3 = false;
				}
				if (baseC.TopViewEdgesIntersected[0].NearEqual(current4.TopViewEdgesIntersected[3]) && baseC.TopViewEdgesIntersected[1].NearEqual(current4.TopViewEdgesIntersected[0]))
				{
					flag3 = false;
				}
				if (baseC.TopViewEdgesIntersected[0].NearEqual(current4.TopViewEdgesIntersected[2]) && baseC.TopViewEdgesIntersected[1].NearEqual(current4.TopViewEdgesIntersected[1]) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[2], true, true) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[3], true, true))
				{
					flag3 = false;
				}
				if (baseC.TopViewEdgesIntersected[0].NearEqual(current4.TopViewEdgesIntersected[0]) && baseC.TopViewEdgesIntersected[1].NearEqual(current4.TopViewEdgesIntersected[3]) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[2], true, true) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[3], true, true))
				{
					flag3 = false;
				}
				if (baseC.TopViewEdgesIntersected[2].NearEqual(current4.TopViewEdgesIntersected[3]) && baseC.TopViewEdgesIntersected[3].NearEqual(current4.TopViewEdgesIntersected[0]))
				{
					flag3 = false;
				}
				if (baseC.TopViewEdgesIntersected[2].NearEqual(current4.TopViewEdgesIntersected[1]) && baseC.TopViewEdgesIntersected[3].NearEqual(current4.TopViewEdgesIntersected[2]))
				{
					flag3 = false;
				}
				if (baseC.TopViewEdgesIntersected[2].NearEqual(current4.TopViewEdgesIntersected[2]) && baseC.TopViewEdgesIntersected[3].NearEqual(current4.TopViewEdgesIntersected[1]) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[0], true, true) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[1], true, true))
				{
					flag3 = false;
				}
				if (baseC.TopViewEdgesIntersected[2].NearEqual(current4.TopViewEdgesIntersected[0]) && baseC.TopViewEdgesIntersected[3].NearEqual(current4.TopViewEdgesIntersected[3]) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[0], true, true) && !current4.TopViewEdgesIntersected.IsPointInside(baseC.TopViewEdgesIntersected[1], true, true))
				{
					flag3 = false;
				}
				if (flag3)
				{
					// GetTopBottomSegment appears to return the first and last segment of a side. If both ends of
					// that face lie inside current4, current4 covers the face, so it is dropped
					// along with the listed walls it intersects.
					if (baseC.WallSides[0].Segments.Count > 0)
					{
						// The face counts as covered when the start of one returned segment and
						// the end of the other both lie inside current4; a null from either call
						// skips this side.
						Line2 line = WallIntersector.GetTopBottomSegment(baseC, 0, true);
						Line2 line2 = WallIntersector.GetTopBottomSegment(baseC, 0, false);
						if (line != null && line2 != null && current4.TopViewEdgesIntersected.IsPointInside(line.p1, true, true) && current4.TopViewEdgesIntersected.IsPointInside(line2.p2, true, true))
						{
							baseObjectCollList.Add(current4);
							foreach (IntersectionWall intersectionWall2 in current4.intersectedWalls)
							{
								BaseWall baseWall2 = baseC.Document.FindBaseObjectByGuid(intersectionWall2.WallGuid) as BaseWall;
								if (baseWall2 != null && baseL.Contains(baseWall2) && !baseObjectCollList.Contains(baseWall2))
								{
									baseObjectCollList.Add(baseWall2);
								}
							}
							continue;
						}
					}
					// Side 2 is tried only if side 0 did not queue current4, because that branch
					// continues to the next candidate.
					if (baseC.WallSides[2].Segments.Count > 0)
					{
						Line2 line = WallIntersector.GetTopBottomSegment(baseC, 2, true);
						Line2 line2 = WallIntersector.GetTopBottomSegment(baseC, 2, false);
						if (line != null && line2 != null && current4.TopViewEdgesIntersected.IsPointInside(line.p1, true, true) && current4.TopViewEdgesIntersected.IsPointInside(line2.p2, true, true))
						{
							baseObjectCollList.Add(current4);
							foreach (IntersectionWall intersectionWall3 in current4.intersectedWalls)
							{
								BaseWall baseWall3 = baseC.Document.FindBaseObjectByGuid(intersectionWall3.WallGuid) as BaseWall;
								if (baseWall3 != null && baseL.Contains(baseWall3) && !baseObjectCollList.Contains(baseWall3))
								{
									baseObjectCollList.Add(baseWall3);
								}
							}
							continue;
						}
					}
				}
				// flag4 repeats the same eight arrangements with the roles swapped. A candidate
				// that did not cover baseC is still queued when one of its own faces lies inside
				// baseC.
				bool flag4 = true;
				if (current4.TopViewEdgesIntersected[0].NearEqual(baseC.TopViewEdgesIntersected[1]) && current4.TopViewEdgesIntersected[1].NearEqual(baseC.TopViewEdgesIntersected[2]))
				{
					flag4 = false;
				}
				if (current4.TopViewEdgesIntersected[0].NearEqual(baseC.TopViewEdgesIntersected[3]) && current4.TopViewEdgesIntersected[1].NearEqual(baseC.TopViewEdgesIntersected[0]))
				{
					flag4 = false;
				}
				if (current4.TopViewEdgesIntersected[0].NearEqual(baseC.TopViewEdgesIntersected[2]) && current4.TopViewEdgesIntersected[1].NearEqual(baseC.TopViewEdgesIntersected[1]) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[2], true, true) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[3], true, true))
				{
					flag4 = false;
				}
				if (current4.TopViewEdgesIntersected[0].NearEqual(baseC.TopViewEdgesIntersected[0]) && current4.TopViewEdgesIntersected[1].NearEqual(baseC.TopViewEdgesIntersected[3]) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[2], true, true) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[3], true, true))
				{
					flag4 = false;
				}
				if (current4.TopViewEdgesIntersected[2].NearEqual(baseC.TopViewEdgesIntersected[3]) && current4.TopViewEdgesIntersected[3].NearEqual(baseC.TopViewEdgesIntersected[0]))
				{
					flag4 = false;
				}
				if (current4.TopViewEdgesIntersected[2].NearEqual(baseC.TopViewEdgesIntersected[1]) && current4.TopViewEdgesIntersected[3].NearEqual(baseC.TopViewEdgesIntersected[2]))
				{
					flag4 = false;
				}
				if (current4.TopViewEdgesIntersected[2].NearEqual(baseC.TopViewEdgesIntersected[2]) && current4.TopViewEdgesIntersected[3].NearEqual(baseC.TopViewEdgesIntersected[1]) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[0], true, true) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[1], true, true))
				{
					flag4 = false;
				}
				if (current4.TopViewEdgesIntersected[2].NearEqual(baseC.TopViewEdgesIntersected[0]) && current4.TopViewEdgesIntersected[3].NearEqual(baseC.TopViewEdgesIntersected[3]) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[0], true, true) && !baseC.TopViewEdgesIntersected.IsPointInside(current4.TopViewEdgesIntersected[1], true, true))
				{
					flag4 = false;
				}
				if (flag4)
				{
					if (current4.WallSides[0].Segments.Count > 0)
					{
						Line2 line = WallIntersector.GetTopBottomSegment(current4, 0, true);
						Line2 line2 = WallIntersector.GetTopBottomSegment(current4, 0, false);
						if (line != null && line2 != null && baseC.TopViewEdgesIntersected.IsPointInside(line.p1, true, true) && baseC.TopViewEdgesIntersected.IsPointInside(line2.p2, true, true))
						{
							baseObjectCollList.Add(current4);
							foreach (IntersectionWall intersectionWall4 in current4.intersectedWalls)
							{
								BaseWall baseWall4 = baseC.Document.FindBaseObjectByGuid(intersectionWall4.WallGuid) as BaseWall;
								if (baseWall4 != null && baseL.Contains(baseWall4) && !baseObjectCollList.Contains(baseWall4))
								{
									baseObjectCollList.Add(baseWall4);
								}
							}
							continue;
						}
					}
					// Last test for this candidate; a hit queues it and its listed intersected
					// walls just as above, and the iteration ends anyway.
					if (current4.WallSides[2].Segments.Count > 0)
					{
						Line2 line = WallIntersector.GetTopBottomSegment(current4, 2, true);
						Line2 line2 = WallIntersector.GetTopBottomSegment(current4, 2, false);
						if (line != null && line2 != null && baseC.TopViewEdgesIntersected.IsPointInside(line.p1, true, true) && baseC.TopViewEdgesIntersected.IsPointInside(line2.p2, true, true))
						{
							baseObjectCollList.Add(current4);
							foreach (IntersectionWall intersectionWall5 in current4.intersectedWalls)
							{
								BaseWall baseWall5 = baseC.Document.FindBaseObjectByGuid(intersectionWall5.WallGuid) as BaseWall;
								if (baseWall5 != null && baseL.Contains(baseWall5) && !baseObjectCollList.Contains(baseWall5))
								{
									baseObjectCollList.Add(baseWall5);
								}
							}
						}
					}
				}
			}
			// Fourth pass over every ordered pair of listed walls. baseC is used here only for the
			// intersection check.
			foreach (BaseWall current5 in baseL)
			{
				foreach (BaseWall current6 in baseL)
				{
					// Parallel or antiparallel within tolerance Tolerance. If any corner of one wall lies
					// on an outer edge of the other, current6 is dropped, but only when it is not
					// recorded as intersecting baseC. Both orders of every pair are visited, so
					// either wall of a touching pair may go.
					if (current5 != current6 && (current5.Direction.NearEqual(current6.Direction, WallIntersector.Tolerance) || current5.Direction.NearEqual(current6.Direction.Inverted(), WallIntersector.Tolerance)))
					{
						// Four tests in order: a corner of current5 on current6's edge 0-1, then
						// on its edge 2-3, then a corner of current6 on current5's edge 0-1, then
						// on its edge 2-3. Only the first true test runs its branch, and all four
						// branches apply the same rule.
						if (current5.TopViewEdges[0].OnLineSegment(current6.TopViewEdges[0], current6.TopViewEdges[1], false) || current5.TopViewEdges[1].OnLineSegment(current6.TopViewEdges[0], current6.TopViewEdges[1], false) || current5.TopViewEdges[2].OnLineSegment(current6.TopViewEdges[0], current6.TopViewEdges[1], false) || current5.TopViewEdges[3].OnLineSegment(current6.TopViewEdges[0], current6.TopViewEdges[1], false))
						{
							if (!baseObjectCollList.Contains(current6))
							{
								// flag5 stays true unless current6 lists baseC's GUID among its
								// intersections.
								bool flag5 = true;
								foreach (IntersectionWall intersectionWall6 in current6.intersectedWalls)
								{
									if (intersectionWall6.WallGuid == baseC.ObjectGuid)
									{
										flag5 = false;
										break;
									}
								}
								if (flag5)
								{
									baseObjectCollList.Add(current6);
								}
							}
						}
						else if (current5.TopViewEdges[0].OnLineSegment(current6.TopViewEdges[2], current6.TopViewEdges[3], false) || current5.TopViewEdges[1].OnLineSegment(current6.TopViewEdges[2], current6.TopViewEdges[3], false) || current5.TopViewEdges[2].OnLineSegment(current6.TopViewEdges[2], current6.TopViewEdges[3], false) || current5.TopViewEdges[3].OnLineSegment(current6.TopViewEdges[2], current6.TopViewEdges[3], false))
						{
							if (!baseObjectCollList.Contains(current6))
							{
								bool flag5 = true;
								foreach (IntersectionWall intersectionWall6 in current6.intersectedWalls)
								{
									if (intersectionWall6.WallGuid == baseC.ObjectGuid)
									{
										flag5 = false;
										break;
									}
								}
								if (flag5)
								{
									baseObjectCollList.Add(current6);
								}
							}
						}
						else if (current6.TopViewEdges[0].OnLineSegment(current5.TopViewEdges[0], current5.TopViewEdges[1], false) || current6.TopViewEdges[1].OnLineSegment(current5.TopViewEdges[0], current5.TopViewEdges[1], false) || current6.TopViewEdges[2].OnLineSegment(current5.TopViewEdges[0], current5.TopViewEdges[1], false) || current6.TopViewEdges[3].OnLineSegment(current5.TopViewEdges[0], current5.TopViewEdges[1], false))
						{
							if (!baseObjectCollList.Contains(current6))
							{
								bool flag5 = true;
								foreach (IntersectionWall intersectionWall6 in current6.intersectedWalls)
								{
									if (intersectionWall6.WallGuid == baseC.ObjectGuid)
									{
										flag5 = false;
										break;
									}
								}
								if (flag5)
								{
									baseObjectCollList.Add(current6);
								}
							}
						}
						else if (current6.TopViewEdges[0].OnLineSegment(current5.TopViewEdges[2], current5.TopViewEdges[3], false) || current6.TopViewEdges[1].OnLineSegment(current5.TopViewEdges[2], current5.TopViewEdges[3], false) || current6.TopViewEdges[2].OnLineSegment(current5.TopViewEdges[2], current5.TopViewEdges[3], false) || current6.TopViewEdges[3].OnLineSegment(current5.TopViewEdges[2], current5.TopViewEdges[3], false))
						{
							if (!baseObjectCollList.Contains(current6))
							{
								bool flag5 = true;
								foreach (IntersectionWall intersectionWall6 in current6.intersectedWalls)
								{
									if (intersectionWall6.WallGuid == baseC.ObjectGuid)
									{
										flag5 = false;
										break;
									}
								}
								if (flag5)
								{
									baseObjectCollList.Add(current6);
								}
							}
						}
					}
				}
			}
			// Deletion happens only now, after every enumeration of baseL has finished.
			foreach (BaseWall current7 in baseObjectCollList)
			{
				baseL.Remove(current7);
			}
		}

		/// <summary>
		/// Recursively adds to baseL the walls reached from baseC through junctions and records
		/// them on baseC as intersected walls. Take each non-Between intersection of baseC with a
		/// wall W, where W also sees baseC at a non-Between location L. Each other wall on W at L
		/// that is not a DivideRoomWall and meets W at a non-Between location is linked to baseC,
		/// using baseC's own location at W. Example: A ends on W, and B also sits on W at that
		/// spot, so B is recorded on A.
		/// </summary>
		private static void GatherConnectedWalls(BaseWall baseC, BaseObjectCollList baseL, ArrayList baseD)
		{
			// Parallel lists holding the wall to record and the location to record it with, paired
			// by index in the final loop.
			BaseObjectCollList baseObjectCollList = new BaseObjectCollList();
			ArrayList arrayList = new ArrayList();
			// Enumerates a copy, so the intersection list may change during recursion without
			// breaking the loop.
			foreach (IntersectionWall intersectionWall in new ArrayList(baseC.intersectedWalls))
			{
				if (intersectionWall.Location != IntersectionLocation.Between)
				{
					BaseWall baseWall = baseC.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as BaseWall;
					if (baseWall != null)
					{
						IntersectionLocation intersectionLocation = WallIntersector.GetWallIntersectionLocation(baseWall, baseC);
						if (intersectionLocation != IntersectionLocation.Between)
						{
							foreach (IntersectionWall intersectionWall2 in new ArrayList(baseWall.intersectedWalls))
							{
								if (intersectionWall2.Location == intersectionLocation)
								{
									if (intersectionWall2.WallGuid != baseC.ObjectGuid)
									{
										BaseWall baseWall2 = baseC.Document.FindBaseObjectByGuid(intersectionWall2.WallGuid) as BaseWall;
										if (baseWall2 != null && !(baseWall2 is DivideRoomWall))
										{
											IntersectionLocation intersectionLocation2 = WallIntersector.GetWallIntersectionLocation(baseWall2, baseWall);
											if (intersectionLocation2 != IntersectionLocation.Between)
											{
												baseObjectCollList.Add(baseWall2);
												arrayList.Add(intersectionWall.Location);
												// Recursion happens only for walls not yet in baseL,
												// which stops cycles and bounds the depth by the
												// number of reachable walls; a wall already listed
												// is still recorded on baseC.
												if (!baseL.Contains(baseWall2))
												{
													baseL.Add(baseWall2);
													if (baseD != null)
													{
														// baseD, when given, receives the location of
														// baseWall2 at W, with one entry for each wall
														// appended here.
														baseD.Add(intersectionLocation2);
													}
													WallIntersector.GatherConnectedWalls(baseWall2, baseL, baseD);
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			// baseC gets its new entries only after all recursion from it has finished; a wall
			// reached through several junctions can appear in these pairs more than once.
			for (int i = 0; i < baseObjectCollList.Count; i++)
			{
				BaseWall baseWall3 = (BaseWall)baseObjectCollList[i];
				IntersectionLocation location = (IntersectionLocation)arrayList[i];
				baseC.AddToIntersectedWalls(baseWall3, location);
			}
		}

		/// <summary>
		/// Appends baseC unless it is already present, so repeated calls keep each wall in the list
		/// once.
		/// </summary>
		private static void AddToWallList(BaseWall baseC, BaseObjectCollList baseL)
		{
			if (!baseL.Contains(baseC))
			{
				baseL.Add(baseC);
			}
		}


		/// <summary>
		/// Makes baseD follow baseC in both directions; a null on either side leaves both segments
		/// untouched.
		/// </summary>
		private static void LinkSegments(WallSegment baseC, WallSegment baseD)
		{
			if (baseC == null || baseD == null)
			{
				return;
			}
			baseC.Next = baseD;
			baseD.Previous = baseC;
		}

		/// <summary>
		/// Picks the segment to follow baseC when tracing an outline. With manP1Equals true,
		/// candidates start where baseC ends; otherwise they end where baseC starts. Candidates
		/// come from all four sides of every wall in baseL, excluding baseC itself. Returns null
		/// when there are no candidates or none qualifies below.
		/// </summary>
		private static WallSegment FindNextWallSegment(WallSegment baseC, BaseObjectCollList baseL, bool manP1Equals)
		{
			WallSegmentList wallSegmentList = new WallSegmentList();
			// Walls that baseC's owner records as intersected; a GUID the document cannot resolve
			// adds a null entry.
			BaseObjectCollList baseObjectCollList = new BaseObjectCollList();
			foreach (IntersectionWall intersectionWall in baseC.WallSide.Owner.intersectedWalls)
			{
				BaseWall baseWall = baseC.WallSide.Owner.Document.FindBaseObjectByGuid(intersectionWall.WallGuid) as BaseWall;
				baseObjectCollList.Add(baseWall);
			}
			foreach (BaseWall baseWall2 in baseL)
			{
				for (int i = 0; i < 4; i++)
				{
					for (int j = 0; j < baseWall2.WallSides[i].Segments.Count; j++)
					{
						WallSegment wallSegment = baseWall2.WallSides[i].Segments[j];
						if (!(wallSegment == baseC))
						{
							if (manP1Equals)
							{
								if (wallSegment.p1.NearEqual(baseC.p2))
								{
									wallSegmentList.Add(wallSegment);
								}
							}
							else if (wallSegment.p2.NearEqual(baseC.p1))
							{
								wallSegmentList.Add(wallSegment);
							}
						}
					}
				}
			}
			// A single candidate is returned as is, even if it lies on baseC's own wall or on a
			// wall that is not intersected.
			if (wallSegmentList.Count == 1)
			{
				return wallSegmentList[0];
			}
			// With several candidates, the first choice is a segment on another intersected wall
			// that runs in baseC's direction, compared as normalized vectors, which makes it a
			// straight continuation.
			foreach (WallSegment current in wallSegmentList)
			{
				if (current.WallSide.Owner != baseC.WallSide.Owner)
				{
					if (baseObjectCollList.Contains(current.WallSide.Owner))
					{
						if (current.p2.SubtractNormalized(current.p1).NearEqual(baseC.p2.SubtractNormalized(baseC.p1)))
						{
							return current;
						}
					}
				}
			}
			// Otherwise the candidate on another intersected wall with the smallest absolute angle
			// wins. The best score starts at 2π, so any smaller angle replaces it, and ties keep
			// the earlier index.
			double num3 = 6.2831853071795862;
			double num4 = num3;
			int num5 = -1;
			for (int k = 0; k < wallSegmentList.Count; k++)
			{
				WallSegment wallSegment2 = wallSegmentList[k];
				if (wallSegment2.WallSide.Owner != baseC.WallSide.Owner)
				{
					if (baseObjectCollList.Contains(wallSegment2.WallSide.Owner))
					{
						if (baseC.p2.NearEqual(wallSegment2.p1))
						{
							// The angle is built from the shared point and the two far ends; the
							// two cases pass the far ends in opposite order.
							num4 = Util.Abs(Vector2.AngleBetweenThreePoints(baseC.p2, wallSegment2.p2, baseC.p1));
						}
						if (baseC.p1.NearEqual(wallSegment2.p2))
						{
							num4 = Util.Abs(Vector2.AngleBetweenThreePoints(baseC.p1, baseC.p2, wallSegment2.p1));
						}
						if (num4 < num3)
						{
							num5 = k;
							num3 = num4;
						}
					}
				}
			}
			if (num5 >= 0)
			{
				return wallSegmentList[num5];
			}
			// Reached only when no candidate on another intersected wall scored below 2π. It
			// returns the first such candidate, or null when none exists.
			foreach (WallSegment current in wallSegmentList)
			{
				if (current.WallSide.Owner != baseC.WallSide.Owner)
				{
					if (baseObjectCollList.Contains(current.WallSide.Owner))
					{
						return current;
					}
				}
			}
			return null;
		}
	}
}
