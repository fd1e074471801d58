/*
 * Decides how two walls that meet in plan are joined, and edits the segment lists on each wall
 * side to match. Intersect picks a handler from the two intersection locations, the wall kinds and
 * whether the directions are parallel. UnIntersect tries the parallel undo first and otherwise
 * reruns that same dispatch. The GetSegment overloads scan one side's Segments list, picked by
 * index from WallSides, and return the first match by point, by endpoints or by line crossing, or
 * null when nothing matches. SplitSegment cuts a segment in place and relinks its neighbours, and
 * Intersect_WallByDivideRoomWall combines these lookups and splits to join a wall end onto a room
 * dividing wall.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCatalog;


namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// Represents a Wall intersector
	/// </summary>
	public sealed partial class WallIntersector
	{
		#region methods

		/// <summary>
		/// Checks run in a fixed order and the first that applies returns. If both walls are
		/// Between, the between handler's result is returned even when it is false. An end against
		/// a Between wall uses the one-end handler only when no other wall meets the end wall at
		/// that same end; otherwise control falls through. Next, a room dividing wall paired with
		/// an ordinary wall is tried. Only when that returns false does the direction test choose
		/// the parallel or the perpendicular handler.
		/// </summary>
		private static bool Intersect(BaseWall wallA, IntersectionLocation WallALocation, BaseWall wallB, IntersectionLocation WallBLocation)
		{

			Poly2List p2l = new Poly2List();
			int pp = p2l.Add(wallA.TopViewEdgesIntersected);
			int pp2 = p2l.Add(wallB.TopViewEdgesIntersected);

			if (WallALocation == IntersectionLocation.Between)
			{
				if (WallBLocation == IntersectionLocation.Between)
				{
					return IntersectBothWallBetweenLocation(wallA, WallALocation, wallB, WallBLocation);
				}
			}
			if (WallALocation != IntersectionLocation.Between && WallBLocation == IntersectionLocation.Between)
			{
				bool trueSidesB = true;
				// Scans wallA's other intersections. If any other wall already meets wallA at the
				// same end, the one-end-by-one-between join is skipped and the later checks
				// decide.
				foreach (IntersectionWall iw in wallA.intersectedWalls)
				{
					if (iw.WallGuid != wallB.ObjectGuid)
					{
						if (iw.Location == WallALocation)
						{
							trueSidesB = false;
							break;
						}
					}

				}

				if (trueSidesB)
				{
					return Intersect_OneEndByOneBetween(wallA, WallALocation, wallB, WallBLocation);
				}
			}
			// Mirror of the previous check with the roles swapped, so the end wall is always the
			// first argument to Intersect_OneEndByOneBetween.
			if (WallBLocation != IntersectionLocation.Between && WallALocation == IntersectionLocation.Between)
			{
				bool trueSidesA = true;
				foreach (IntersectionWall iw in wallB.intersectedWalls)
				{
					if (iw.WallGuid != wallA.ObjectGuid)
					{
						if (iw.Location == WallBLocation)
						{
							trueSidesA = false;
							break;
						}
					}
				}

				if (trueSidesA)
				{
					return Intersect_OneEndByOneBetween(wallB, WallBLocation, wallA, WallALocation);
				}
			}

			// Only one of the two walls may be a DivideRoomWall here. Two dividing walls skip both
			// branches and go straight to the direction test.
			if (wallA is DivideRoomWall && (!(wallB is DivideRoomWall)))
			{
				if (Intersect_DivideRoomWall(wallA, WallALocation, wallB, WallBLocation))
					return true;
			}

			if ((wallB is DivideRoomWall) && (!(wallA is DivideRoomWall)))
			{
				if (Intersect_DivideRoomWall(wallB, WallBLocation, wallA, WallALocation))
					return true;
			}

			// Directions equal or opposite within Tolerance both count as parallel. Every other angle
			// goes to the perpendicular handler, not only right angles.
			if (wallA.Direction.NearEqual(wallB.Direction, Tolerance) || wallA.Direction.NearEqual(wallB.Direction.Inverted(), Tolerance))
			{
				return Intersect_ParallelWalls(wallA, WallALocation, wallB, WallBLocation);
			}
			else
			{
				return Intersect_PerpendicularWalls(wallA, WallALocation, wallB, WallBLocation);
			}



		}

		/// <summary>
		/// When the parallel undo reports no work, the walls are joined again through the full
		/// Intersect dispatch, and that join's result is returned.
		/// </summary>
		private static bool UnIntersect(BaseWall wallA, IntersectionLocation WallALocation, BaseWall wallB, IntersectionLocation WallBLocation)
		{
			if (UnIntersect_ParallelWall(wallA, WallALocation, wallB, WallBLocation))
				return true;

			return Intersect(wallA, WallALocation, wallB, WallBLocation);
		}

		/// <summary>
		/// True only when point lies inside poly and no other point of power also lies inside poly;
		/// points near-equal to point itself are ignored. Example: if power has corners A and B
		/// both inside poly, testing A gives false because B is inside too.
		/// </summary>
		private static bool IsPointInsideOfPoly(Vector2 point, Poly2 poly, Poly2 power)
		{
			bool b = poly.IsPointInside(point, false, false);
			if (b)
			{
				foreach (Vector2 pp2 in power.Points)
				{

					if (!pp2.NearEqual(point))
					{
						if (poly.IsPointInside(pp2, false, false))
						{
							b = false;
							break;
						}
					}
				}
			}
			return b;
		}

		/// <summary>
		/// True only when exactly one pair of points coincides within Tolerance. Sharing an edge gives two
		/// or more matches. Duplicate points in either polygon add extra matches, so they can turn
		/// a single shared corner into false.
		/// </summary>
		private static bool IsOneVertex(Poly2 p0, Poly2 p1)
		{
			int count = 0;

			foreach (Vector2 p00 in p0.Points)
			{
				foreach (Vector2 p11 in p1.Points)
				{
					if (p00.NearEqual(p11, Tolerance))
					{
						count++;
					}
				}
			}
			return count == 1;
		}

		/// <summary>
		/// Returns true when a corner of one footprint lies on the other's outline while the
		/// remaining three corners are not inside it, tested in both directions. The fixed indexes
		/// 0 to 3 require four-point polygons. The first pass uses TopViewEdges; the second
		/// overwrites both polygons with TopViewEdgesIntersected and repeats the tests. A match in
		/// either the plain or the intersected footprints is therefore enough.
		/// </summary>
		private static bool NeedResetIntersectedPolygon(BaseWall wallA, BaseWall wallB)
		{
			Poly2 targetPolygon = new Poly2(wallA.TopViewEdges);
			Poly2 sourcePolygon = new Poly2(wallB.TopViewEdges);

			for (int k = 0; k < 2; k++)
			{
				if (targetPolygon.IsPointOfPoly(sourcePolygon[0], true))
				{
					if (!targetPolygon.IsPointInside(sourcePolygon[1], true, true))
					{
						if (!targetPolygon.IsPointInside(sourcePolygon[2], true, true))
						{
							if (!targetPolygon.IsPointInside(sourcePolygon[3], true, true))
							{
								return true;
							}
						}
					}
				}
				if (targetPolygon.IsPointOfPoly(sourcePolygon[1], true))
				{
					if (!targetPolygon.IsPointInside(sourcePolygon[0], true, true))
					{
						if (!targetPolygon.IsPointInside(sourcePolygon[2], true, true))
						{
							if (!targetPolygon.IsPointInside(sourcePolygon[3], true, true))
							{
								return true;
							}
						}
					}
				}
				if (targetPolygon.IsPointOfPoly(sourcePolygon[2], true))
				{
					if (!targetPolygon.IsPointInside(sourcePolygon[0], true, true))
					{
						if (!targetPolygon.IsPointInside(sourcePolygon[1], true, true))
						{
							if (!targetPolygon.IsPointInside(sourcePolygon[3], true, true))
							{
								return true;
							}
						}
					}
				}
				if (targetPolygon.IsPointOfPoly(sourcePolygon[3], true))
				{
					if (!targetPolygon.IsPointInside(sourcePolygon[0], true, true))
					{
						if (!targetPolygon.IsPointInside(sourcePolygon[1], true, true))
						{
							if (!targetPolygon.IsPointInside(sourcePolygon[2], true, true))
							{
								return true;
							}
						}
					}
				}

				// Source
				if (sourcePolygon.IsPointOfPoly(targetPolygon[0], true))
				{
					if (!sourcePolygon.IsPointInside(targetPolygon[1], true, true))
					{
						if (!sourcePolygon.IsPointInside(targetPolygon[2], true, true))
						{
							if (!sourcePolygon.IsPointInside(targetPolygon[3], true, true))
							{
								return true;
							}
						}
					}
				}
				if (sourcePolygon.IsPointOfPoly(targetPolygon[1], true))
				{
					if (!sourcePolygon.IsPointInside(targetPolygon[0], true, true))
					{
						if (!sourcePolygon.IsPointInside(targetPolygon[2], true, true))
						{
							if (!sourcePolygon.IsPointInside(targetPolygon[3], true, true))
							{
								return true;
							}
						}
					}
				}
				if (sourcePolygon.IsPointOfPoly(targetPolygon[2], true))
				{
					if (!sourcePolygon.IsPointInside(targetPolygon[0], true, true))
					{
						if (!sourcePolygon.IsPointInside(targetPolygon[1], true, true))
						{
							if (!sourcePolygon.IsPointInside(targetPolygon[3], true, true))
							{
								return true;
							}
						}
					}
				}
				if (sourcePolygon.IsPointOfPoly(targetPolygon[3], true))
				{
					if (!sourcePolygon.IsPointInside(targetPolygon[0], true, true))
					{
						if (!sourcePolygon.IsPointInside(targetPolygon[1], true, true))
						{
							if (!sourcePolygon.IsPointInside(targetPolygon[2], true, true))
							{
								return true;
							}
						}
					}
				}

				// Reuses the same Poly2 objects for the second pass. After that pass the loop ends
				// and false is returned.
				targetPolygon.CopyValuesFrom(wallA.TopViewEdgesIntersected);
				sourcePolygon.CopyValuesFrom(wallB.TopViewEdgesIntersected);
			}
			return false;
		}

		/// <summary>
		/// Returns the first segment of the side whose span contains point, with acceptColinearLine
		/// passed through to OnLineSegment. When point sits on an endpoint shared by two segments,
		/// the earlier one in list order wins.
		/// </summary>
		private static WallSegment GetSegment(BaseWall wall, int side, Vector2 point, bool acceptColinearLine)
		{
			foreach (WallSegment segment in wall.WallSides[side].Segments)
			{
				if (point.OnLineSegment(segment.p1, segment.p2, acceptColinearLine))
				{
					return segment;
				}
			}
			return null;
		}

		/// <summary>
		/// Gets the segment.
		/// </summary>
		/// <param name="wall">The wall.</param>
		/// <param name="side">The side.</param>
		/// <param name="p1">The p1.</param>
		/// <param name="p2">The p2.</param>
		/// <returns></returns>
		private static WallSegment GetSegment(BaseWall wall, int side, Vector2 p1, Vector2 p2)
		{
			// Endpoints are matched in order with the default NearEqual tolerance, so a segment
			// stored from p2 to p1 is not found.
			foreach (WallSegment wallSegment in wall.WallSides[side].Segments)
			{
				if (wallSegment.p1.NearEqual(p1))
				{
					if (wallSegment.p2.NearEqual(p2))
						return wallSegment;
				}
			}
			return null;
		}

		/// <summary>
		/// The line is the first argument to IntersectionTwoLines and the segment the second.
		/// Besides a proper crossing, insideOnly selects which of the two edge-inside result types,
		/// named for that argument order, also counts.
		/// </summary>
		private static WallSegment GetSegment(BaseWall wall, int side, Line2 line, bool insideOnly)
		{
			foreach (WallSegment wallSegment in wall.WallSides[side].Segments)
			{
				Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(line, (Line2)wallSegment);
				if (result.Hit)
				{
					if (result.Type == Intersection2.LineIntersectionType.LinesCross)
					{
						return wallSegment;
					}
					if (insideOnly && result.Type == Intersection2.LineIntersectionType.LineBEdgeInsideA)
					{
						return wallSegment;
					}
					if (!insideOnly && result.Type == Intersection2.LineIntersectionType.LineAEdgeInsideB)
						return wallSegment;
				}
			}
			return null;
		}

		/// <summary>
		/// Accepts only a proper crossing. Unlike the other line overloads, the segment is passed
		/// as the first line and the given line as the second.
		/// </summary>
		private static WallSegment GetSegment(BaseWall wall, int side, Line2 line)
		{
			foreach (WallSegment wallSegment in wall.WallSides[side].Segments)
			{
				Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines((Line2)wallSegment, line);
				if (result.Hit)
				{
					if (result.Type == Intersection2.LineIntersectionType.LinesCross)
					{
						return wallSegment;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Also copies the crossing point into intersectionPoint. When nothing crosses, it returns
		/// null and leaves intersectionPoint unchanged.
		/// </summary>
		private static WallSegment GetSegment(BaseWall wall, int side, Line2 line, ref Vector2 intersectionPoint)
		{
			foreach (WallSegment wallSegment in wall.WallSides[side].Segments)
			{
				Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(line, (Line2)wallSegment);
				if (result.Hit)
				{
					if (result.Type == Intersection2.LineIntersectionType.LinesCross)
					{
						intersectionPoint.CopyValuesFrom(result.IntersectionPoint);
						return wallSegment;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Gets the segment.
		/// </summary>
		/// <param name="wall">The wall.</param>
		/// <param name="side">The side.</param>
		/// <param name="line">The line.</param>
		/// <param name="insideOnly">if set to <c>true</c> [inside only].</param>
		/// <param name="point">The point.</param>
		/// <returns></returns>
		private static WallSegment GetSegment(BaseWall wall, int side, Line2 line, bool insideOnly, ref Vector2 point)
		{
			foreach (WallSegment wallSegment in wall.WallSides[side].Segments)
			{
				Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(line, (Line2)wallSegment);
				// Here there is no Hit check; only the result type decides. Point is written only
				// when a segment is returned.
				if (result.Type == Intersection2.LineIntersectionType.LinesCross)
				{
					point.CopyValuesFrom(result.IntersectionPoint);
					return wallSegment;
				}
				if (insideOnly && result.Type == Intersection2.LineIntersectionType.LineBEdgeInsideA)
				{
					point.CopyValuesFrom(result.IntersectionPoint);
					return wallSegment;
				}
				if (!insideOnly && result.Type == Intersection2.LineIntersectionType.LineAEdgeInsideB)
				{
					point.CopyValuesFrom(result.IntersectionPoint);
					return wallSegment;
				}
			}
			return null;
		}

		/// <summary>
		/// Unlike the other overloads, this one keeps scanning. Among crossing segments it keeps
		/// the last one whose crossing is strictly nearer p1 (getBlident true) or nearer p2
		/// (false), and point holds that segment's crossing. Example with getBlident true:
		/// crossings 2 and 8 units from p1 on two segments 10 units long; the first qualifies (2
		/// &lt; 8), the second does not (8 &gt; 2), so the first is returned.
		/// </summary>
		private static WallSegment GetSegment(BaseWall wall, int side, Line2 line, ref Vector2 point, bool getBlident)
		{
			WallSegment result = null;
			Intersection2.LineIntersectionResult result2;
			foreach (WallSegment wallSegment in wall.WallSides[side].Segments)
			{
				result2 = Intersection2.IntersectionTwoLines(line, (Line2)wallSegment);
				if (result2.Hit)
				{
					if (result2.Type == Intersection2.LineIntersectionType.LinesCross)
					{
						if (getBlident)
						{
							if ((wallSegment.p1.GetDistanceTo(result2.IntersectionPoint) < wallSegment.p2.GetDistanceTo(result2.IntersectionPoint)))
							{
								point.CopyValuesFrom(result2.IntersectionPoint);
								result = wallSegment;
							}

						}
						else
						{
							if ((wallSegment.p2.GetDistanceTo(result2.IntersectionPoint) < wallSegment.p1.GetDistanceTo(result2.IntersectionPoint)))
							{
								point.CopyValuesFrom(result2.IntersectionPoint);
								result = wallSegment;
							}

						}
					}
				}
			}

			if (result != null)
				return result;

			// When no crossing met the distance rule, including a crossing exactly at mid-span,
			// the first crossing segment is returned instead, together with its point.
			return GetSegment(wall, side, line, ref point);
		}

		/// <summary>
		/// Cuts segment at point, inserts a copy for the cut-off part and returns that copy. With
		/// beginning true, the copy runs from segment.p1 to point and goes before segment, which
		/// now starts at point. Otherwise the copy runs from point to segment.p2 and goes after.
		/// Example: (0,0)-(10,0) split at (4,0) with beginning true gives a new (0,0)-(4,0) before
		/// the original, which becomes (4,0)-(10,0).
		/// </summary>
		private static WallSegment SplitSegment(WallSegment segment, Vector2 point, bool beginning)
		{
			WallSegment newSegment = new WallSegment(segment);
			if (beginning)
			{
				int index = segment.WallSide.Segments.IndexOf(segment);
				if (index < 0)
				{
					// A segment not found in its side's list puts the copy at the front.
					index = 0;
				}
				newSegment.p2.CopyValuesFrom(point);

				// dernier tronçon restant
				segment.p1.CopyValuesFrom(point);

				segment.WallSide.Segments.Insert(index, newSegment);

				// Previous may point at a segment that is no longer in its owner's list. In that
				// case a segment with the same endpoints is looked up on that wall side, and no
				// link is made if none is found.
				WallSegment segBefore = segment.Previous;
				
				if(segBefore != null)
				{
					BaseWall bw = segBefore.WallSide.Owner;
					int side = (int)segBefore.WallSide.Location;
					if(!bw.WallSides[side].Segments.Contains(segBefore))
					{
						segBefore = GetSegment(bw, side, segBefore.p1, segBefore.p2);
					}
				}
				if(segBefore != null)
				{
					// The outer predecessor is linked to the new leading piece, and the following
					// segment is then linked to segment, which keeps the trailing part.
					InitializeNeighborSegments(segBefore, newSegment);
				}
				WallSegment segAfter = segment.Next;
				if (segAfter != null)
				{
					BaseWall bw = segAfter.WallSide.Owner;
					int side = (int)segAfter.WallSide.Location;
					if (!bw.WallSides[side].Segments.Contains(segAfter))
					{
						segAfter = GetSegment(bw, side, segAfter.p1, segAfter.p2);
					}
				}
				if (segAfter != null)
				{
					InitializeNeighborSegments(segment, segAfter);
				}
			}
			else
			{
				// There is no negative-index guard here. If segment is missing, IndexOf returns -1
				// and the copy is inserted at index 0.
				int index = segment.WallSide.Segments.IndexOf(segment);
				newSegment.p1.CopyValuesFrom(point);

				// dernier tronçon restant
				segment.p2.CopyValuesFrom(point);

				segment.WallSide.Segments.Insert(index + 1, newSegment);

				WallSegment segAfter = segment.Next;
				if (segAfter != null)
				{
					BaseWall bw = segAfter.WallSide.Owner;
					int side = (int)segAfter.WallSide.Location;
					if (!bw.WallSides[side].Segments.Contains(segAfter))
					{
						segAfter = GetSegment(bw, side, segAfter.p1, segAfter.p2);
					}
				}
				if (segAfter != null)
				{
					// The copy holds the trailing part, so it takes the link to the following
					// segment, while segment stays linked to its predecessor.
					InitializeNeighborSegments(newSegment, segAfter);
				}
				WallSegment segBefore = segment.Previous;
				if (segBefore != null)
				{
					BaseWall bw = segBefore.WallSide.Owner;
					int side = (int)segBefore.WallSide.Location;
					if (!bw.WallSides[side].Segments.Contains(segBefore))
					{
						segBefore = GetSegment(bw, side, segBefore.p1, segBefore.p2);
					}
				}
				if (segBefore != null)
				{
					InitializeNeighborSegments(segBefore, segment);
				}
			}
			return newSegment;
		}

		/// <summary>
		/// Intersects the end of a wall with a room dividing wall.
		/// </summary>
		private static bool Intersect_WallByDivideRoomWall(BaseWall wallA, IntersectionLocation WallALocation, BaseWall wallB, IntersectionLocation WallBLocation)
		{
			if (WallBLocation != IntersectionLocation.Between)
			{
				return false;
			}
			if (WallALocation == IntersectionLocation.Between)
			{
				return false;
			}
			if (!(wallB is DivideRoomWall))
			{
				return false;
			}
			Line2 line = new Line2(wallA.CenterLine);
			Line2 line2 = new Line2(wallB.CenterLine);

			WallSegment wallSegmentB1_1 = null, wallSegmentB1_2 = null, wallSegmentB2_1 = null, wallSegmentB2_2 = null, awallSegmentA1 = null, awallSegmentA2 = null;
			Vector2 p1 = new Vector2();
			Vector2 p2 = new Vector2();
			Vector2 p3 = new Vector2();
			Vector2 p4 = new Vector2();
			switch (WallALocation)
			{
				case IntersectionLocation.Beginning:
					// The far end of wallA is line.p2 when the join is at its beginning. If both
					// crossings are not found here, the complementary test below is false, so the
					// method ends with false.
					if (line2.OnLeftSide(line.p2))
					{
						wallSegmentB1_1 = GetWallSegmentByLocation(wallA, 0, true);
						wallSegmentB1_2 = GetWallSegmentByLocation(wallA, 2, false);
						awallSegmentA1 = GetSegment(wallB, 2, wallSegmentB1_1, ref p1);
						awallSegmentA2 = GetSegment(wallB, 2, wallSegmentB1_2, ref p2);
						if (awallSegmentA1 != null && awallSegmentA2 != null)
						{
							wallA.WallSides[3].Segments.Clear();
							// When both of wallA's sides cross the same wallB segment, a duplicate
							// is inserted before that segment and linked to its predecessor. Each
							// of the two splits then works on its own segment object.
							if (awallSegmentA1 == awallSegmentA2)
							{
								WallSegment aWallSegmentA1Append = new WallSegment(awallSegmentA1.WallSide, awallSegmentA1.p1, awallSegmentA1.p2);
								awallSegmentA1.WallSide.Segments.Insert(awallSegmentA1.WallSide.Segments.IndexOf(awallSegmentA1),
								                                        aWallSegmentA1Append);
								InitializeNeighborSegments(awallSegmentA1.Previous, aWallSegmentA1Append);
								bool blA = SplitSegment(aWallSegmentA1Append, wallSegmentB1_1, p1);
								bool blB = SplitSegment(wallSegmentB1_2, awallSegmentA1, p2);
							}
							else
							{
								bool blA = SplitSegment(awallSegmentA1, wallSegmentB1_1, p1);
								bool blB = SplitSegment(wallSegmentB1_2, awallSegmentA2, p2);
							}
							return true;
						}

					}
					// Right-of-centre case: the same steps are run against wallB's side 0.
					if (!line2.OnLeftSide(line.p2))
					{
						wallSegmentB1_1 = GetWallSegmentByLocation(wallA, 0, true);
						wallSegmentB1_2 = GetWallSegmentByLocation(wallA, 2, false);
						wallSegmentB2_1 = GetSegment(wallB, 0, wallSegmentB1_1, ref p1);
						wallSegmentB2_2 = GetSegment(wallB, 0, wallSegmentB1_2, ref p2);
						if (wallSegmentB2_1 != null && wallSegmentB2_2 != null)
						{
							wallA.WallSides[3].Segments.Clear();
							if (wallSegmentB2_1 == wallSegmentB2_2)
							{
								WallSegment aWallSegmentA1Append = new WallSegment(wallSegmentB2_1.WallSide, wallSegmentB2_1.p1, wallSegmentB2_1.p2);
								wallSegmentB2_1.WallSide.Segments.Insert(wallSegmentB2_1.WallSide.Segments.IndexOf(wallSegmentB2_1),
								                                         aWallSegmentA1Append);
								InitializeNeighborSegments(wallSegmentB2_1.Previous, aWallSegmentA1Append);
								bool blA = SplitSegment(aWallSegmentA1Append, wallSegmentB1_1, p1);
								bool blB = SplitSegment(wallSegmentB1_2, wallSegmentB2_1, p2);
							}
							else
							{
								bool blA = SplitSegment(wallSegmentB2_1, wallSegmentB1_1, p1);
								bool blB = SplitSegment(wallSegmentB1_2, wallSegmentB2_2, p2);
							}
							return true;
						}
					}
					break;
				case IntersectionLocation.End:
					// At the End, the far end is line.p1, and the lookups for wallA's sides use
					// the opposite location flags from the Beginning case.
					if (line2.OnLeftSide(line.p1))
					{
						wallSegmentB1_1 = GetWallSegmentByLocation(wallA, 0, false);
						wallSegmentB1_2 = GetWallSegmentByLocation(wallA, 2, true);
						awallSegmentA1 = GetSegment(wallB, 2, wallSegmentB1_1, ref p1);
						awallSegmentA2 = GetSegment(wallB, 2, wallSegmentB1_2, ref p2);
						if (awallSegmentA1 != null && awallSegmentA2 != null)
						{
							wallA.WallSides[1].Segments.Clear();
							if (awallSegmentA1 == awallSegmentA2)
							{
								WallSegment aWallSegmentA1Append = new WallSegment(awallSegmentA1.WallSide, awallSegmentA1.p1, awallSegmentA1.p2);
								awallSegmentA1.WallSide.Segments.Insert(awallSegmentA1.WallSide.Segments.IndexOf(awallSegmentA1),
								                                        aWallSegmentA1Append);
								InitializeNeighborSegments(awallSegmentA1.Previous, aWallSegmentA1Append);
								// Here the side-2 crossing goes with the inserted duplicate and
								// the side-0 crossing with the original, the reverse of the
								// Beginning case.
								bool blA = SplitSegment(aWallSegmentA1Append, wallSegmentB1_2, p2);
								bool blB = SplitSegment(wallSegmentB1_1, awallSegmentA1, p1);
							}
							else
							{
								bool blA = SplitSegment(awallSegmentA2, wallSegmentB1_2, p2);
								bool blB = SplitSegment(wallSegmentB1_1, awallSegmentA1, p1);
							}
							return true;
						}

					}
					if (!line2.OnLeftSide(line.p1))
					{
						wallSegmentB1_1 = GetWallSegmentByLocation(wallA, 0, false);
						wallSegmentB1_2 = GetWallSegmentByLocation(wallA, 2, true);
						wallSegmentB2_1 = GetSegment(wallB, 0, wallSegmentB1_1, ref p1);
						wallSegmentB2_2 = GetSegment(wallB, 0, wallSegmentB1_2, ref p2);
						if (wallSegmentB2_1 != null && wallSegmentB2_2 != null)
						{
							wallA.WallSides[1].Segments.Clear();
							if (wallSegmentB2_1 == wallSegmentB2_2)
							{
								WallSegment aWallSegmentA1Append = new WallSegment(wallSegmentB2_1.WallSide, wallSegmentB2_1.p1, wallSegmentB2_1.p2);
								wallSegmentB2_1.WallSide.Segments.Insert(wallSegmentB2_1.WallSide.Segments.IndexOf(wallSegmentB2_1),
								                                         aWallSegmentA1Append);
								InitializeNeighborSegments(wallSegmentB2_1.Previous, aWallSegmentA1Append);
								bool blA = SplitSegment(aWallSegmentA1Append, wallSegmentB1_2, p2);
								bool blB = SplitSegment(wallSegmentB1_1, wallSegmentB2_1, p1);
							}
							else
							{
								bool blA = SplitSegment(wallSegmentB2_2, wallSegmentB1_2, p2);
								bool blB = SplitSegment(wallSegmentB1_1, wallSegmentB2_1, p1);
							}
							return true;
						}
					}
					break;
			}
			// Reached when the chosen side of wallB did not give both crossings, or when the
			// location is neither Beginning nor End.
			return false;
		}
		#endregion
	}
}
