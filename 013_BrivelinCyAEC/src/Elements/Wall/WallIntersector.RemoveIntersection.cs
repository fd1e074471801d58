/*
 * De-intersects wall outline segments in a top view. The segment-list RemoveIntersection splits
 * each undivided segment where another segment crosses it, adds the pieces to the list and marks
 * the original Divided. The wall-pair RemoveIntersection instead stretches a face segment of each
 * of two walls to a shared point outside every wall in the collection, then clears one cap side on
 * each wall. UnCoveredWall, DivideWall and RemoveWallSide handle overlapping walls: they either
 * move cap segment endpoints onto the other wall's corners or clear caps that lie inside it.
 * RemoveCap clears a cap whose endpoints fall inside other walls. All of them change the Segments
 * lists of WallSides in place.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// Provides method to de-intersect the intersected wall.
	/// </summary>
	public sealed partial class WallIntersector
	{
		// Boolean: change anything
		static bool RemoveIntersection(
			WallSegmentList segs,
			WallSegment current
		)
		{
			// Returns true when at least one piece of nonzero length was added, or at once when a
			// parallel segment meets current end to start; that early return leaves later segments
			// unvisited.
			bool done = false;
			Vector2 currentDir = new Vector2(current.WallSide.Owner.Direction);
			// n is read once, so pieces appended to segs during the loop are not visited in this
			// pass and are only examined if the method is called again.
			int n = segs.Count;
			for (int i = 0; i < n; i++)
			{
				WallSegment w = segs[i];
				// A Divided segment has already been replaced by its pieces and stays in the list
				// only as a skipped entry.
				if(!w.Divided)
				{
					// Important!! Otherwise won't work!
					// Parallel line has to be treated
					Vector2 wDir = new Vector2(w.WallSide.Owner.Direction);
					// When w continues current end to start (w.p1 at current.p2 or w.p2 at
					// current.p1), the method gives up and returns true, even if nothing was split
					// yet.
					if(currentDir.NearEqual(wDir, Tolerance) || 
						currentDir.NearEqual(wDir.Inverted(), Tolerance))
					{
						if(w.p1.NearEqual(current.p2) || w.p2.NearEqual(current.p1))
						{
							return true; // just return and wait for next round
						}
					}
					// Only a hit of type ExactIntersection leads to a split; any other result
					// leaves w untouched.
					Intersection2.LineIntersectionResult result = Intersection2.
						IntersectionTwoLines(w, current);
					if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExactIntersection)
					{
						// The segments only touch at the hit point: current starts where w ends
						// (checked only when w is not on the Front or Rear face), or current ends
						// where w starts. Then current is tested against one edge of the owner's
						// intersected outline, corners 0-1 by default or 2-3 for a Back face; if
						// current crosses that edge exactly, w is left whole.
						if(
							(
								(
									w.WallSide.Location != WallFaceLocation.Front &&
									w.WallSide.Location != WallFaceLocation.Rear
								) &&
								current.p1.NearEqual(result.IntersectionPoint) &&
								w.p2.NearEqual(result.IntersectionPoint)
							) ||
							(
								current.p2.NearEqual(result.IntersectionPoint) &&
								w.p1.NearEqual(result.IntersectionPoint)
							)
						)
						{
							int intersectedTopViewEdgeIndex = 0;
							if(w.WallSide.Location == WallFaceLocation.Back)
								intersectedTopViewEdgeIndex = 2;
							BaseWall wtemp = w.WallSide.Owner;
							Intersection2.LineIntersectionResult resultTemp =
							Intersection2.IntersectionTwoLines(
								current.p1, current.p2,
								wtemp.TopViewEdgesIntersected[intersectedTopViewEdgeIndex],
								wtemp.TopViewEdgesIntersected[intersectedTopViewEdgeIndex+1]
							);
							if(resultTemp.Hit && resultTemp.Type == Intersection2.LineIntersectionType.ExactIntersection)
								continue;
						}
						// First piece runs from w.p1 to the hit point and is skipped when the hit
						// lies on w.p1. Example: w (0,0)-(10,0) hit at (4,0) gives (0,0)-(4,0)
						// here and (4,0)-(10,0) below.
						if(!w.p1.NearEqual(result.IntersectionPoint))
						{
							WallSegment wnew = new WallSegment(w);
							wnew.p2.CopyValuesFrom(result.IntersectionPoint);
							// A piece of near-zero length is dropped, and w is not flagged Divided
							// on its account.
							if(!Util.NearZero(wnew.Length))
							{
								// w.Previous may refer to a segment no longer in its owner's side
								// list; FindSegment then looks up one on the same wall side with
								// the same endpoints, and the second null check allows for it
								// finding none.
								WallSegment wcompare = w.Previous;

								if(wcompare != null)
								{
									BaseWall wtemp = wcompare.WallSide.Owner;
									// The side's Location doubles as the index into the owner's
									// WallSides.
									int index = (int)wcompare.WallSide.Location;
									if(!wtemp.WallSides[index].Segments.Contains(wcompare))
									{
										wcompare = WallIntersector.FindSegment(wtemp, index,
																			   wcompare.p1, wcompare.p2);
									}
								}
								if(wcompare != null)
								{
									// A link back to w itself is skipped; otherwise the neighbour
									// is paired with the new piece only if its end meets the
									// piece's start, so the chain stays connected end to start.
									if(wcompare != w)
									{
										if(wcompare.p2.NearEqual(wnew.p1))
											WallIntersector.RemoveIntersection(wcompare, wnew);
									}
								}
								// If the piece ends where current starts they are paired too,
								// piece first, in the same end-to-start order.
								if(wnew.p2.NearEqual(current.p1))
									WallIntersector.RemoveIntersection(wnew, current);
								// w stays in segs flagged Divided instead of being removed, so the
								// indices and n stay valid while the loop runs.
								segs.Add(wnew);
								w.Divided = true;
								done = true;
							}
						}
						// Second piece runs from the hit point to w.p2, built the same way but
						// checked against w.Next, whose start must meet the piece's end; a hit
						// strictly inside w adds both pieces.
						if(!w.p2.NearEqual(result.IntersectionPoint))
						{
							WallSegment wnew = new WallSegment(w);
							wnew.p1.CopyValuesFrom(result.IntersectionPoint);
							if(!Util.NearZero(wnew.Length))
							{
								WallSegment wcompare = w.Next;
								if(wcompare != null)
								{
									BaseWall wtemp = wcompare.WallSide.Owner;
									int index = (int)wcompare.WallSide.Location;
									if(!wtemp.WallSides[index].Segments.Contains(wcompare))
									{
										wcompare = WallIntersector.FindSegment(wtemp, index,
																			   wcompare.p1, wcompare.p2);
									}
								}
								if(wcompare != null && wcompare != w && wcompare.p1.NearEqual(wnew.p2))
									WallIntersector.RemoveIntersection(wnew, wcompare);
								// current comes first here because the piece starts where current
								// ends.
								if(wnew.p1.NearEqual(current.p2))
									WallIntersector.RemoveIntersection(current, wnew);
								segs.Add(wnew);
								w.Divided = true;
								done = true;
							}
						}
					}
				}
			}
			return done;
		}

		/// <summary>
		/// Clears a cap side of w that go meets. For edge 0, side 1 is cleared if go ends where
		/// side 1's segment chosen by FirstLastSegment with true starts, and side 3 if go starts
		/// where the one chosen with false ends; edge 2 swaps sides 1 and 3. Any other edge value
		/// changes nothing.
		/// </summary>
		static void RemoveIntersection(BaseWall w,int edge, WallSegment go)
		{
			switch (edge)
			{
				case 0:
					// The Count checks keep FirstLastSegment from being asked about an empty side;
					// its result is still tested for null.
					if(w.WallSides[1].Segments.Count > 0)
					{
						WallSegment wall = FirstLastSegment(w, 1, true);
						if(wall != null && go.p2.NearEqual(wall.p1))
							w.WallSides[1].Segments.Clear();
					}
					if(w.WallSides[3].Segments.Count > 0)
					{
						WallSegment wall = FirstLastSegment(w, 3, false);
						if(wall != null && go.p1.NearEqual(wall.p2))
							w.WallSides[3].Segments.Clear();
					}
					break;
				case 2:
					if(w.WallSides[3].Segments.Count > 0)
					{
						WallSegment wall = FirstLastSegment(w, 3, true);
						if(wall != null && go.p2.NearEqual(wall.p1))
							w.WallSides[3].Segments.Clear();
					}
					if(w.WallSides[1].Segments.Count > 0)
					{
						WallSegment wall = FirstLastSegment(w, 1, false);
						if(wall != null && go.p1.NearEqual(wall.p2))
							w.WallSides[1].Segments.Clear();
					}
					break;
			}
		}

		// Check if the wall is covered
		static bool UnCoveredWall(BaseWall w, BaseWall check)
		{
			// Returns true only for walls whose directions are equal or opposite within Tolerance
			// and that share no end. Each test below matches w's corner pair 0/3 or 1/2 against
			// check's pair 1/2 or 3/0 in either order, and any match resets found to false. Walls
			// that are not parallel always give false.
			bool found = false;
			Vector2 wDir = new Vector2(w.Direction);
			Vector2 checkDir = new Vector2(check.Direction);
			if(wDir.NearEqual(checkDir, Tolerance) || wDir.NearEqual(checkDir.Inverted(), Tolerance))
			{
				found = true;
				if(w.TopViewEdges[0].NearEqual(check.TopViewEdges[1]))
				{
					if(w.TopViewEdges[3].NearEqual(check.TopViewEdges[2]))
					{
						found = false; // equal
					}
				}
				if(w.TopViewEdges[0].NearEqual(check.TopViewEdges[3]))
				{
					if(w.TopViewEdges[3].NearEqual(check.TopViewEdges[0]))
					{
						found = false; // equal
					}
				}
				if(w.TopViewEdges[1].NearEqual(check.TopViewEdges[2]))
				{
					if(w.TopViewEdges[2].NearEqual(check.TopViewEdges[1]))
					{
						found = false; // equal
					}
				}
				if(w.TopViewEdges[1].NearEqual(check.TopViewEdges[0]))
				{
					if(w.TopViewEdges[2].NearEqual(check.TopViewEdges[3]))
					{
						found = false; // equal
					}
				}
			}
			return found;
		}

		// Divided the wall if the wall totally covered to another wall
		static void DivideWall(BaseWall w,BaseWall u)
		{
			// Tests w's corners in the order 3, 1, 0, 2 against u's edges 1-2 and 3-0, and only
			// the first corner found on such an edge is used. Corners 3 and 0 move w's side 3,
			// corners 1 and 2 its side 1; u's edge 1-2 pairs with u's side 1 and edge 3-0 with
			// side 3. Corners 3 and 1 set the start (p1), corners 0 and 2 the end (p2), so each
			// cap then ends at a corner of the other wall.
			if(w.TopViewEdges[3].OnLineSegment(u.TopViewEdges[1],
													   u.TopViewEdges[2]))
			{
				// Only Segments[0] of a side is adjusted; an empty side is left alone.
				if(w.WallSides[3].Segments.Count > 0)
					w.WallSides[3].Segments[0].p1.CopyValuesFrom(u.TopViewEdges[1]);
				if(u.WallSides[1].Segments.Count > 0)
					u.WallSides[1].Segments[0].p1.CopyValuesFrom(w.TopViewEdges[3]);
			}
			else if(w.TopViewEdges[3].OnLineSegment(u.TopViewEdges[3],
													   u.TopViewEdges[0]))
			{
				if(w.WallSides[3].Segments.Count > 0)
					w.WallSides[3].Segments[0].p1.CopyValuesFrom(u.TopViewEdges[3]);
				if(u.WallSides[3].Segments.Count > 0)
					u.WallSides[3].Segments[0].p1.CopyValuesFrom(w.TopViewEdges[3]);
			}
			else if(w.TopViewEdges[1].OnLineSegment(u.TopViewEdges[1],
													   u.TopViewEdges[2]))
			{
				if(w.WallSides[1].Segments.Count > 0)
					w.WallSides[1].Segments[0].p1.CopyValuesFrom(u.TopViewEdges[1]);
				if(u.WallSides[1].Segments.Count > 0)
					u.WallSides[1].Segments[0].p1.CopyValuesFrom(w.TopViewEdges[1]);
			}
			else if(w.TopViewEdges[1].OnLineSegment(u.TopViewEdges[3],
													   u.TopViewEdges[0]))
			{
				if(w.WallSides[1].Segments.Count > 0)
					w.WallSides[1].Segments[0].p1.CopyValuesFrom(u.TopViewEdges[3]);
				if(u.WallSides[3].Segments.Count > 0)
					u.WallSides[3].Segments[0].p1.CopyValuesFrom(w.TopViewEdges[1]);
			}
			else if(w.TopViewEdges[0].OnLineSegment(u.TopViewEdges[1],
													   u.TopViewEdges[2]))
			{
				if(w.WallSides[3].Segments.Count > 0)
					w.WallSides[3].Segments[0].p2.CopyValuesFrom(u.TopViewEdges[2]);
				if(u.WallSides[1].Segments.Count > 0)
					u.WallSides[1].Segments[0].p2.CopyValuesFrom(w.TopViewEdges[0]);
			}
			else if(w.TopViewEdges[0].OnLineSegment(u.TopViewEdges[3],
													   u.TopViewEdges[0]))
			{
				if(w.WallSides[3].Segments.Count > 0)
					w.WallSides[3].Segments[0].p2.CopyValuesFrom(u.TopViewEdges[0]);
				if(u.WallSides[3].Segments.Count > 0)
					u.WallSides[3].Segments[0].p2.CopyValuesFrom(w.TopViewEdges[0]);
			}
			else if(w.TopViewEdges[2].OnLineSegment(u.TopViewEdges[1],
													   u.TopViewEdges[2]))
			{
				if(w.WallSides[1].Segments.Count > 0)
					w.WallSides[1].Segments[0].p2.CopyValuesFrom(u.TopViewEdges[2]);
				if(u.WallSides[1].Segments.Count > 0)
					u.WallSides[1].Segments[0].p2.CopyValuesFrom(w.TopViewEdges[2]);
			}
			else if(w.TopViewEdges[2].OnLineSegment(u.TopViewEdges[3],
													   u.TopViewEdges[0]))
			{
				if(w.WallSides[1].Segments.Count > 0)
					w.WallSides[1].Segments[0].p2.CopyValuesFrom(u.TopViewEdges[0]);
				if(u.WallSides[3].Segments.Count > 0)
					u.WallSides[3].Segments[0].p2.CopyValuesFrom(w.TopViewEdges[2]);
			}
		}

		// Remove cap if the wall totally covered to another wall
		static void RemoveCap(BaseWall w, BaseObjectCollList cols)
		{
			// i takes only the values 1 and 3.
			for(int i = 1; i < 4; i += 2)
			{
				if(w.WallSides[i].Segments != null)
				{
					if(w.WallSides[i].Segments.Count > 0)
					{
						// The flags are set before the loop over cols and never reset, so p1 may
						// fall inside one wall and p2 inside another and the side is still
						// cleared.
						bool firstPointInside = false;
						bool secondPointInside = false;
						// Only the segment FirstLastSegment returns with true is tested, not every
						// segment of the side.
						WallSegment w0 = FirstLastSegment(w, i, true);
						foreach(BaseWall u in cols)
						{
							// w is skipped, so only other walls can cover its cap.
							if(u != w)
							{
								if(u.TopViewEdgesIntersected.IsPointInside(
								   w0.p1, true, true))
									firstPointInside = true;
								if(u.TopViewEdgesIntersected.IsPointInside(
								   w0.p2, true, true))
									secondPointInside = true;
								if(firstPointInside && secondPointInside)
								{
									w.WallSides[i].Segments.Clear();
									break;
								}
							}
						}
					}
				}
			}
		}

		// Remove wall side from the other wall, if the wall side lies inside the other wall
		static void RemoveWallSide(BaseWall w,BaseWall v)
		{
			// Parallel walls with no shared end are trimmed against each other by DivideWall;
			// non-parallel walls, or parallel walls sharing an end, go through the clearing below,
			// which tests against TopViewEdges rather than the intersected outline.
			if(UnCoveredWall(w,v))
				WallIntersector.DivideWall(w,v);
			else
			{
				Vector2 wDir = new Vector2(w.Direction);
				Vector2 vDir = new Vector2(v.Direction);
				// w's side 1 is cleared only for non-parallel walls, while w's side 3 and both of
				// v's cap sides are tested in either case; a side is cleared when any one of its
				// segments has an endpoint inside the other wall's outline.
				if(!wDir.NearEqual(vDir, Tolerance) && !wDir.NearEqual(vDir.Inverted(), Tolerance))
				{
					foreach(WallSegment s in w.WallSides[1].Segments)
					{
						if(v.TopViewEdges.IsPointInside(s.p1, true, true) ||
							v.TopViewEdges.IsPointInside(s.p2, true, true))
						{
							// Leaving the loop right after Clear stops the enumeration over the
							// list that was just emptied.
							w.WallSides[1].Segments.Clear();
							break;
						}
					}
				}
				foreach(WallSegment s in w.WallSides[3].Segments)
				{
					if(v.TopViewEdges.IsPointInside(s.p1, true, true) ||
						v.TopViewEdges.IsPointInside(s.p2, true, true))
					{
						w.WallSides[3].Segments.Clear();
						break;
					}
				}
				foreach(WallSegment s in v.WallSides[1].Segments)
				{
					if(w.TopViewEdges.IsPointInside(s.p1, true, true) ||
						w.TopViewEdges.IsPointInside(s.p2, true, true))
					{
						v.WallSides[1].Segments.Clear();
						break;
					}
				}
				foreach(WallSegment s in v.WallSides[3].Segments)
				{
					if(w.TopViewEdges.IsPointInside(s.p1, true, true) ||
						w.TopViewEdges.IsPointInside(s.p2, true, true))
					{
						v.WallSides[3].Segments.Clear();
						// return has the same effect as break here, since this is the method's
						// last loop.
						return;
					}
				}
			}
		}

		/// <summary>
		/// Returns true only when point lies inside none of the walls' intersected outlines in
		/// cols; an empty cols gives true.
		/// </summary>
		static bool CheckIntersectionAtExteriorSide(Vector2 point, BaseObjectCollList cols)
		{
			foreach(BaseWall w in cols)
			{
				if(w.TopViewEdgesIntersected.IsPointInside(
						point, true, true))
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Joins two walls by extending one face segment of each to their extended intersection.
		/// Eight cases are tried in order, each pairing an end of a face segment of w (side 0 or 2)
		/// with an end of one of v; the first case whose conditions all hold moves both ends onto
		/// the point, pairs the segments, clears one cap side on each wall and returns. If no case
		/// fits, nothing changes.
		/// </summary>
		static void RemoveIntersection(BaseWall w,BaseWall v,BaseObjectCollList cols)
		{
			// Copies of the centre line ends, used only for the distance comparisons below.
			Vector2 wBack1 = new Vector2(w.CenterLine.p1);
			Vector2 wBack2 = new Vector2(w.CenterLine.p2);
			Vector2 vBack1 = new Vector2(v.CenterLine.p1);
			Vector2 vBack2 = new Vector2(v.CenterLine.p2);
			bool wextended = false;
			bool vextended = false;
			Line2 l1 = new Line2(w.CenterLine.p1.x, w.CenterLine.p1.y,
							     w.CenterLine.p2.x, w.CenterLine.p2.y);
			Line2 l2 = new Line2(v.CenterLine.p1.x, v.CenterLine.p1.y,
							     v.CenterLine.p2.x, v.CenterLine.p2.y);
			// The centre lines' intersection point is used whether or not Hit is set, as a
			// reference for which end of each wall faces the other.
			Intersection2.LineIntersectionResult result = 
				Intersection2.IntersectionTwoLines(l1, l2);

			// wextended is true when w's p1 end is nearer the intersection; e.g. a centre line
			// (0,0)-(10,0) crossing at (-1,0) compares 1 < 11. vextended does the same for v.
			if(wBack1.GetDistanceTo(result.IntersectionPoint) <
				wBack2.GetDistanceTo(result.IntersectionPoint))
			{
				wextended = true;
			}
			
			if(vBack1.GetDistanceTo(result.IntersectionPoint) <
				vBack2.GetDistanceTo(result.IntersectionPoint))
			{
				vextended = true;
			}

			bool f0in = false;
			bool f1in = false;
			bool f2in = false;
			bool f3in = false;

			// f0in to f3in record which corners of w lie inside v's intersected outline; together
			// with the two end flags they select the case.
			if(v.TopViewEdgesIntersected.IsPointInside(w.TopViewEdges[0],
														true, true))
			{
				f0in = true;
			}
			if(v.TopViewEdgesIntersected.IsPointInside(w.TopViewEdges[1],
														true, true))
			{
				f1in = true;
			}
			if(v.TopViewEdgesIntersected.IsPointInside(w.TopViewEdges[2],
														true, true))
			{
				f2in = true;
			}
			if(v.TopViewEdgesIntersected.IsPointInside(w.TopViewEdges[3],
														true, true))
			{
				f3in = true;
			}

			// s0 and startDir carry over between blocks: a block guarded by s0 != null reuses the
			// values left by the latest block that assigned them.
			WallSegment s0 = null;
			WallSegment s1 = null;
			Vector2 startDir = null;
			Vector2 endDir = null;

			if(w.WallSides[0].Segments.Count > 0)
			{
				if(v.WallSides[0].Segments.Count > 0)
				{
					s0 = FirstLastSegment(w, 0, true);
					s1 = FirstLastSegment(v, 0, false);
					// startDir points from p2 to p1 and endDir from p1 to p2, so a point passes
					// only if it lies beyond s0.p1 and toward s1.p2 from s1.p1. Example: s0
					// (0,0)-(5,0) gives startDir (-1,0); a point (-2,0) passes, while (7,0) gives
					// (1,0) and fails.
					startDir = s0.p1.SubtractNormalized(s0.p2);
					endDir = s1.p2.SubtractNormalized(s1.p1);
					if( (f2in && !wextended && vextended) ||
						(f3in && wextended && !vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						// Only an ExtendedIntersection is accepted, and the point must also lie
						// outside every wall outline in cols.
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if (CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if (result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance))
								{
									if (result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance))
									{
										// s0 is moved at its start and s1 at its end onto the
										// shared point, then paired; w's side 3 and v's side 1 are
										// cleared and no later case is tried.
										s0.p1.CopyValuesFrom(result.IntersectionPoint);
										s1.p2.CopyValuesFrom(result.IntersectionPoint);
										WallIntersector.RemoveIntersection(s1, s0);
										w.WallSides[3].Segments.Clear();
										v.WallSides[1].Segments.Clear();
										return;
									}
								}
							}
						}
					}
				}
			}
			if(s0 != null)
			{
				// Case two joins the same s0 with the end of v's face 2; its flags test vextended
				// inverted relative to case one.
				if(v.WallSides[2].Segments.Count > 0)
				{
					s1 = FirstLastSegment(v, 2, false);
					endDir = s1.p2.SubtractNormalized(s1.p1);
					if( (f2in && !wextended && !vextended) ||
						(f3in && wextended && vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if (CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if (result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance))
								{
									if (result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance))
									{
										s0.p1.CopyValuesFrom(result.IntersectionPoint);
										s1.p2.CopyValuesFrom(result.IntersectionPoint);
										WallIntersector.RemoveIntersection(s1, s0);
										w.WallSides[3].Segments.Clear();
										v.WallSides[3].Segments.Clear();
										return;
									}
								}
							}
						}
					}
				}
			}
			// Cases three and four use the start of w's face 2, with corners 0 and 1 instead of 2
			// and 3 deciding.
			if(w.WallSides[2].Segments.Count > 0)
			{
				if(v.WallSides[0].Segments.Count > 0)
				{
					s0 = FirstLastSegment(w, 2, true);
					s1 = FirstLastSegment(v, 0, false);
					startDir = s0.p1.SubtractNormalized(s0.p2);
					endDir = s1.p2.SubtractNormalized(s1.p1);
					
					if( (f0in && wextended && vextended) ||
						(f1in && !wextended && !vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if(CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if(result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance))
								{
									if(result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance))
									{
										s0.p1.CopyValuesFrom(result.IntersectionPoint);
										s1.p2.CopyValuesFrom(result.IntersectionPoint);
										WallIntersector.RemoveIntersection(s1, s0);
										w.WallSides[1].Segments.Clear();
										v.WallSides[1].Segments.Clear();
										return;
									}
								}
							}
						}
					}
				}
			}
			// Case four takes the latest s0 with the end of v's face 2; on success w's side 1 and
			// v's side 3 are cleared.
			if(s0 != null)
			{
				if(v.WallSides[2].Segments.Count > 0)
				{
					s1 = FirstLastSegment(v, 2, false);
					endDir = s1.p2.SubtractNormalized(s1.p1);
					if( (f0in && wextended && !vextended) ||
						(f1in && !wextended && vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if(CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if(result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance))
								{
									if(result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance))
									{
										s0.p1.CopyValuesFrom(result.IntersectionPoint);
										s1.p2.CopyValuesFrom(result.IntersectionPoint);
										WallIntersector.RemoveIntersection(s1, s0);
										w.WallSides[1].Segments.Clear();
										v.WallSides[3].Segments.Clear();
										return;
									}
								}
							}
						}
					}
				}
			}

			// The last four cases mirror the first four with the other ends: s0's p2 and s1's p1
			// move to the point, which must lie toward s0.p2 from s0.p1 and beyond s1.p1, and the
			// pair is passed in the order s0, s1.
			if(w.WallSides[0].Segments.Count > 0)
			{
				if(v.WallSides[0].Segments.Count > 0)
				{
					s0 = FirstLastSegment(w, 0, false);
					s1 = FirstLastSegment(v, 0, true);
					startDir = s0.p2.SubtractNormalized(s0.p1);
					endDir = s1.p1.SubtractNormalized(s1.p2);
					if( (f2in && !wextended && vextended)||
						(f3in && wextended && !vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if (CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if (result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance) &&
									result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance))
								{
									s0.p2.CopyValuesFrom(result.IntersectionPoint);
									s1.p1.CopyValuesFrom(result.IntersectionPoint);
									WallIntersector.RemoveIntersection(s0, s1);
									w.WallSides[1].Segments.Clear();
									v.WallSides[3].Segments.Clear();
									return;
								}
							}
						}
					}
				}
			}
			// Case six takes the latest s0 with the start of v's face 2 and clears side 1 of both
			// walls on success.
			if(s0 != null)
			{
				if(v.WallSides[2].Segments.Count > 0)
				{
					s1 = FirstLastSegment(v, 2, true);
					endDir = s1.p1.SubtractNormalized(s1.p2);
					if( (f2in && !wextended && !vextended) ||
						(f3in && wextended && vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if(CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if(result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance))
								{
									if(result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance))
									{
										s0.p2.CopyValuesFrom(result.IntersectionPoint);
										s1.p1.CopyValuesFrom(result.IntersectionPoint);
										WallIntersector.RemoveIntersection(s0, s1);
										w.WallSides[1].Segments.Clear();
										v.WallSides[1].Segments.Clear();
										return;
									}
								}
							}
						}
					}
				}
			}
			// Case seven joins the end of w's face 2 with the start of v's face 0 and clears side
			// 3 of both walls.
			if(w.WallSides[2].Segments.Count > 0)
			{
				if(v.WallSides[0].Segments.Count > 0)
				{
					s0 = FirstLastSegment(w, 2, false);
					s1 = FirstLastSegment(v, 0, true);
					startDir = s0.p2.SubtractNormalized(s0.p1);
					endDir = s1.p1.SubtractNormalized(s1.p2);
					if( (f0in && wextended && vextended) || 
						(f1in && !wextended && !vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if(CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if(result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance) &&
									result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance)	)
								{
									s0.p2.CopyValuesFrom(result.IntersectionPoint);
									s1.p1.CopyValuesFrom(result.IntersectionPoint);
									WallIntersector.RemoveIntersection(s0, s1);
									w.WallSides[3].Segments.Clear();
									v.WallSides[3].Segments.Clear();
									return;
								}
							}
						}
					}
				}
			}
			// Case eight takes the latest s0 with the start of v's face 2, clearing w's side 3 and
			// v's side 1; if it fails too, the method ends without any change.
			if(s0 != null)
			{
				if(v.WallSides[2].Segments.Count > 0)
				{
					s1 = FirstLastSegment(v, 2, true);
					endDir = s1.p1.SubtractNormalized(s1.p2);
					if( (f0in && wextended && !vextended) ||
						(f1in && !wextended && vextended)	)
					{
						result = Intersection2.IntersectionTwoLines(s0, s1);
						if(result.Hit && result.Type == Intersection2.LineIntersectionType.ExtendedIntersection)
						{
							if(CheckIntersectionAtExteriorSide(result.IntersectionPoint, cols))
							{
								if(result.IntersectionPoint.SubtractNormalized(s0.p1).NearEqual(startDir, Tolerance))
								{
									if(result.IntersectionPoint.SubtractNormalized(s1.p1).NearEqual(endDir, Tolerance))
									{
										s0.p2.CopyValuesFrom(result.IntersectionPoint);
										s1.p1.CopyValuesFrom(result.IntersectionPoint);
										WallIntersector.RemoveIntersection(s0, s1);
										w.WallSides[3].Segments.Clear();
										v.WallSides[1].Segments.Clear();
										return;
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
