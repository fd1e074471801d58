/*
 * Rewrites the segment chains on wall sides so that two walls meet cleanly in plan, and picks the
 * next wall by turning angle when walking a chain of walls. IntersectWallPair chooses a path from
 * the location each wall reports for the other: divide-room walls that cross go to
 * CrossDivideWalls, an ordinary wall end landing on another wall's side goes to JoinWallEndToSide,
 * and everything else goes through a general path. That general path, also used by
 * UpdateBetweenIntersection, copies one side list of wall2, runs removeUnused against every
 * segment of wall1, drops punctiform pieces and passes the result to UpdateIntersection_M. It then
 * relinks matching segments through Previous/Next and replaces the side list with the
 * non-zero-length results. Sides 0 and 2 act as the two faces picked by OnLeftSide, while end caps
 * go on side 3 at a Beginning and on side 1 at an End. After segment lists change,
 * BuildEdgesFromSegments runs on both walls, and UpdateWinIntersection runs in both directions
 * last.
 */
using System;

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
	public sealed partial class WallIntersector
	{
		/// <returns>false - can not intersect</returns>
		private static bool IntersectDivideWallsAtEnd(BaseWall wall1, IntersectionLocation loc1, BaseWall wall2, IntersectionLocation loc2)
		{

			// At least one wall must be a divide-room wall, and exactly one location must be
			// Between, meaning one wall's end lands on the other's face. If both or neither are
			// Between, false is returned and nothing changes. When the face segment is not found,
			// the method still returns true.
			if (!(wall1 is DivideRoomWall) && !(wall2 is DivideRoomWall))
				return false;

			if (loc1!=IntersectionLocation.Between && loc2 != IntersectionLocation.Between)
				return false;

			if (loc1==IntersectionLocation.Between && loc2==IntersectionLocation.Between)
				return false;

			WallSegment segment1=null;
			WallSegment segment2=null;
			int index = -1;

			// Here wall2's end lies on wall1. wallSide becomes 2 when the midpoint of wall2's
			// centre line is left of wall1's centre line, otherwise 0, so the face turned toward
			// wall2 is the one split.
			if (loc1==IntersectionLocation.Between)
			{
				Line2 line1 = new Line2(wall1.CenterLine);
				Line2 line2 = new Line2(wall2.CenterLine);
				Vector2 pc = line2.p1.MidPoint(line2.p2) ;

				int wallSide = 0;

				if (loc2==IntersectionLocation.Beginning)
				{
					if (pc.OnLeftSide(line1.p1,line1.p2))
						wallSide = 2;

					// The false argument is passed through unchanged. If no segment on that face
					// contains wall2's start point, this branch leaves every list untouched.
					segment1=SegmentContainsPoint(wall1, wallSide, line2.p1,false);
					if (segment1!=null)
					{
						index=wall1.WallSides[wallSide].Segments.IndexOf(segment1);
						WallSegment prev = segment1.Previous;
						// After the two CopyValuesFrom calls, segment1 starts at the junction
						// point and segment2 ends at it. segment2 is inserted at segment1's old
						// index, so it precedes segment1 in the list. The chain then runs prev,
						// segment2, wall2's first side-0 segment, around wall2 to its last side-2
						// segment, and back to segment1.
						segment2 = new WallSegment(segment1);
						segment1.p1.CopyValuesFrom(line2.p1);
						segment2.p2.CopyValuesFrom(line2.p1);
						ConnectSegments(prev,segment2);
						ConnectSegments(segment2,wall2.WallSides[0].Segments[0]);
						ConnectSegments(wall2.WallSides[2].Segments[wall2.WallSides[2].Segments.Count-1],segment1);
						wall1.WallSides[wallSide].Segments.Insert(index,segment2);
					}
				}
				else if (loc2==IntersectionLocation.End)
				{
					if (pc.OnLeftSide(line1.p1,line1.p2))
						wallSide = 2;
					segment1 = SegmentContainsPoint(wall1, wallSide, line2.p2,false);
					if (segment1!=null)
					{
						index=wall1.WallSides[wallSide].Segments.IndexOf(segment1);
						WallSegment prev = segment1.Previous;
						segment2 = new WallSegment(segment1);
						segment1.p1.CopyValuesFrom(line2.p2);
						segment2.p2.CopyValuesFrom(line2.p2);
						ConnectSegments(prev,segment2);
						ConnectSegments(segment2,wall2.WallSides[2].Segments[0]);
						ConnectSegments(wall2.WallSides[0].Segments[wall2.WallSides[0].Segments.Count-1],segment1);
						wall1.WallSides[wallSide].Segments.Insert(index,segment2);
					}
				}
			}

			// The roles are swapped here, with wall1's end lying on wall2's face. Because exactly
			// one location is Between, this block and the one above never both run.
			if (loc2==IntersectionLocation.Between)
			{
				Line2 line1 = new Line2(wall1.CenterLine);
				Line2 line2 = new Line2(wall2.CenterLine);
				Vector2 pc = line1.p1.MidPoint(line1.p2) ;

				int wallSide = 0;

				if (loc1==IntersectionLocation.Beginning)
				{
					if (pc.OnLeftSide(line2.p1,line2.p2))
						wallSide = 2;
					segment1=SegmentContainsPoint(wall2, wallSide, line1.p1,false);
					if (segment1!=null)
					{
						index=wall2.WallSides[wallSide].Segments.IndexOf(segment1);
						WallSegment prev = segment1.Previous;
						segment2 = new WallSegment(segment1);
						segment1.p1.CopyValuesFrom(line1.p1);
						segment2.p2.CopyValuesFrom(line1.p1);
						ConnectSegments(prev,segment2);
						ConnectSegments(segment2,wall1.WallSides[0].Segments[0]);
						ConnectSegments(wall1.WallSides[2].Segments[wall1.WallSides[2].Segments.Count-1],segment1);
						wall2.WallSides[wallSide].Segments.Insert(index,segment2);
					}
				}
				else if (loc1==IntersectionLocation.End)
				{
					if (pc.OnLeftSide(line2.p1,line2.p2))
						wallSide = 2;
					segment1 = SegmentContainsPoint(wall2, wallSide, line1.p2,false);
					if (segment1!=null)
					{
						index=wall2.WallSides[wallSide].Segments.IndexOf(segment1);
						WallSegment prev = segment1.Previous;
						segment2 = new WallSegment(segment1);
						segment1.p1.CopyValuesFrom(line1.p2);
						segment2.p2.CopyValuesFrom(line1.p2);
						ConnectSegments(prev,segment2);
						ConnectSegments(segment2,wall1.WallSides[2].Segments[0]);
						ConnectSegments(wall1.WallSides[0].Segments[wall1.WallSides[0].Segments.Count-1],segment1);
						wall2.WallSides[wallSide].Segments.Insert(index,segment2);
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Both walls must be Between, and at least one must be a divide-room wall. Their centre
		/// lines must cross within both segments. All four faces (sides 0 and 2 of each wall) must
		/// have a segment containing the crossing point, otherwise false is returned before
		/// anything is split.
		/// </summary>
		private static bool IntersectDivideWallsCrossing(BaseWall wall1, IntersectionLocation loc1, BaseWall wall2, IntersectionLocation loc2)
		{

			if (!(wall1 is DivideRoomWall) && !(wall2 is DivideRoomWall))
				return false;

			if (loc1 != IntersectionLocation.Between || loc2 != IntersectionLocation.Between)
				return false;

			Line2 line1 = new Line2(wall1.CenterLine.p1.x, wall1.CenterLine.p1.y, wall1.CenterLine.p2.x, wall1.CenterLine.p2.y);
			Line2 line2 = new Line2(wall2.CenterLine.p1.x, wall2.CenterLine.p1.y, wall2.CenterLine.p2.x, wall2.CenterLine.p2.y);
			Intersection2.LineIntersectionResult intRes = Intersection2.IntersectionTwoLines(line1, line2);
			if (!intRes.Hit || intRes.Type != Intersection2.LineIntersectionType.IntersectSegments)
				return false;

			if (intRes.Type != Intersection2.LineIntersectionType.IntersectSegments)
				return false;

			WallSegment l1 = SegmentContainsPoint(wall1, 0, intRes.IntersectionPoint, false);
			WallSegment l2 = SegmentContainsPoint(wall1, 2, intRes.IntersectionPoint, false);
			WallSegment p1 = SegmentContainsPoint(wall2, 0, intRes.IntersectionPoint, false);
			WallSegment p2 = SegmentContainsPoint(wall2, 2, intRes.IntersectionPoint, false);

			if (l1 == null || l2 == null || p1 == null || p2 == null)
			{
				return false;
			}


			// Each face direction is reversed to unit length, so the test point lies 0.1 back from
			// the crossing on the part before it. Example: l1 from (0,0) to (10,0) crossing at
			// (5,0) gives direction (-1,0) and test point (4.9,0).
			Vector2 directionL1 = l1.p2.SubtractNormalized(l1.p1).Inverted();
			Vector2 directionL2 = l2.p2.SubtractNormalized(l2.p1).Inverted();
			Vector2 directionP1 = p1.p2.SubtractNormalized(p1.p1).Inverted();
			Vector2 directionP2 = p2.p2.SubtractNormalized(p2.p1).Inverted();


			Vector2 testPointL1 = intRes.IntersectionPoint.AddedToPoint(0.1, directionL1);
			Vector2 testPointL2 = intRes.IntersectionPoint.AddedToPoint(0.1, directionL2);
			Vector2 testPointP1 = intRes.IntersectionPoint.AddedToPoint(0.1, directionP1);
			Vector2 testPointP2 = intRes.IntersectionPoint.AddedToPoint(0.1, directionP2);

			// The test points are computed before splitting, because the choices below read the
			// face segments p1, p2, l1 and l2 after SplitSegment has run.
			WallSegment s1 = SplitSegment(l1, intRes.IntersectionPoint, true);
			WallSegment s2 = SplitSegment(l2, intRes.IntersectionPoint, true);
			WallSegment s3 = SplitSegment(p1, intRes.IntersectionPoint, true);
			WallSegment s4 = SplitSegment(p2, intRes.IntersectionPoint, true);

			// Each piece of a wall1 face links to wall2's face p1, unless its test point lies left
			// of p1, in which case it links to p2. Wall2's pieces are matched against l1 and l2
			// the same way.
			WallSegment seg = p1;
			if (testPointL1.OnLeftSide(seg.p1, seg.p2)) seg = p2;
			ConnectSegments(s1, seg);

			seg = p1;
			if (testPointL2.OnLeftSide(seg.p1, seg.p2)) seg = p2;
			ConnectSegments(s2, seg);

			seg = l1;
			if (testPointP1.OnLeftSide(seg.p1, seg.p2)) seg = l2;
			ConnectSegments(s3, seg);

			seg = l1;
			if (testPointP2.OnLeftSide(seg.p1, seg.p2)) seg = l2;
			ConnectSegments(s4, seg);

			// The segment links were rewired, so both walls rebuild their edges before returning.
			wall1.BuildEdgesFromSegments(false);
			wall2.BuildEdgesFromSegments(false);

			return true;
		}

		private static void UpdateBetweenIntersection(BaseWall wall1, IntersectionLocation loc1, BaseWall wall2, IntersectionLocation loc2)
		{

			// This runs when at least one location is Between. Unlike IntersectWallPair, it
			// processes all four sides of wall2, not just 0 and 2.
			if (loc1 != IntersectionLocation.Between && loc2 != IntersectionLocation.Between)
				return;

			for (int i = 0; i < 4; i++)
			{
				WallSegmentList invalid = new WallSegmentList();
				//1st  remove unused segments
				invalid = wall2.WallSides[i].Segments.Copy();
				int pc = 0;
				while (pc < wall2.WallSides[i].Segments.Count)
				{
					for (int j = 0; j < 4; j++)
					{
						int index = 0;
						while (index < wall1.WallSides[j].Segments.Count)
						{
							WallSegment ls = wall1.WallSides[j].Segments[index];
							removeUnused(invalid, ls);
							index++;
						}
					}
					pc++;
				}

				// Punctiform pieces are dropped before UpdateIntersection_M trims the list against
				// wall1.
				RemovePunctiformSegments(invalid);

				WallIntersector.UpdateIntersection_M(wall1, invalid, false);

				

				//now re-connect segments 
				foreach (WallSegment inv in wall2.WallSides[i].Segments)
				{
					foreach (WallSegment s in invalid)
					{
						if (inv.p1.NearEqual(s.p1) && inv.p2.NearEqual(s.p2))
						{
							ConnectSegments(inv.Previous, s);
							ConnectSegments(s, inv.Next);
						}
					}
				}




				// The side list is rebuilt only from result segments with non-zero length, so
				// zero-length leftovers are discarded rather than kept in the chain.
				wall2.WallSides[i].Segments.Clear();
				foreach (WallSegment ws in invalid)
				{
					if (!Util.NearZero(ws.Length))
					{
						wall2.WallSides[i].Segments.Add(ws);
					}
				}
			}
			

			// Edges are rebuilt before window intersections are updated, and both directions run
			// because each wall's openings are checked against the other.
			wall1.BuildEdgesFromSegments(false);
			wall2.BuildEdgesFromSegments(false);

			WallIntersector.UpdateWinIntersection(wall1, wall2);
			WallIntersector.UpdateWinIntersection(wall2, wall1);
		}

		private static void IntersectWallPair(BaseWall wall1, BaseWall wall2)
		{
			// Ltype and Ptype hold GetIntersectionWith in each direction. Edges are rebuilt first
			// so that every later step works on current geometry.
			IntersectionLocation Ltype = WallIntersector.GetIntersectionWith(wall1, wall2);
			IntersectionLocation Ptype = WallIntersector.GetIntersectionWith(wall2, wall1);

			wall1.BuildEdgesFromSegments(false);
			wall2.BuildEdgesFromSegments(false);

			if (wall1 is DivideRoomWall)
			{
				if (wall2 is DivideRoomWall)
				{
					if (Ltype == IntersectionLocation.Between && Ptype == IntersectionLocation.Between)
					{
						// If CrossDivideWalls returns false, control falls through to the general
						// path below instead of returning.
						if (WallIntersector.CrossDivideWalls(wall1, Ltype, wall2, Ptype))
							return;
					}
				}
			}

			if (!(wall1 is DivideRoomWall) && !(wall2 is DivideRoomWall))
			{
				// For two ordinary walls where one is Between and the other is at an end,
				// JoinWallEndToSide is called with the Between wall first. For example, Ltype
				// Between and Ptype End passes (wall1, Ltype, wall2, Ptype).
				if (Ltype == IntersectionLocation.Between)
				{
					if (Ptype == IntersectionLocation.Beginning ||
						Ptype == IntersectionLocation.End)
					{
						WallIntersector.JoinWallEndToSide(wall1, Ltype, wall2, Ptype);
						return;
					}
				}
				if (Ptype == IntersectionLocation.Between)
				{
					if (Ltype == IntersectionLocation.Beginning ||
						Ltype == IntersectionLocation.End)
					{
						WallIntersector.JoinWallEndToSide(wall2, Ptype, wall1, Ltype);
						return;
					}
				}
			}

			// Stepping by 2 visits only sides 0 and 2 of wall2, the two faces. The end sides 1 and
			// 3 keep their segments.
			for (int i = 0; i < 4; i += 2)
			{
				WallSegmentList invalid = new WallSegmentList();
				//1st  remove unused segments
				invalid = wall2.WallSides[i].Segments.Copy();
				int pc = 0;
				while (pc < wall2.WallSides[i].Segments.Count)
				{
					for (int j = 0; j < 4; j++)
					{
						int index = 0;
						while (index < wall1.WallSides[j].Segments.Count)
						{
							WallSegment ls = wall1.WallSides[j].Segments[index];
							removeUnused(invalid, ls);
							index++;
						}
					}
					pc++;
				}

				// Here edges are rebuilt inside the loop, so the pass for side 2 sees edges that
				// reflect the changes made for side 0.
				wall1.BuildEdgesFromSegments(false);
				wall2.BuildEdgesFromSegments(false);

				WallIntersector.RemovePunctiformSegments(invalid);

				WallIntersector.UpdateIntersection_M(wall1, invalid, false);

				//now re-connect segments 
				foreach (WallSegment inv in wall2.WallSides[i].Segments)
				{
					foreach (WallSegment s in invalid)
					{
						// The nested test matches the combined condition in
						// UpdateBetweenIntersection: both end points must near-equal.
						if (inv.p1.NearEqual(s.p1))
						{
							if (inv.p2.NearEqual(s.p2))
							{
								ConnectSegments(inv.Previous, s);
								ConnectSegments(s, inv.Next);
							}
						}
					}
				}




				wall2.WallSides[i].Segments.Clear();
				foreach (WallSegment ws in invalid)
				{
					if (!Util.NearZero(ws.Length))
					{
						wall2.WallSides[i].Segments.Add(ws);
					}
				}

			}


			wall1.BuildEdgesFromSegments(false);
			wall2.BuildEdgesFromSegments(false);

			WallIntersector.UpdateWinIntersection(wall1, wall2);
			WallIntersector.UpdateWinIntersection(wall2, wall1);
		}

		/// <summary>
		/// True only when the two segments point the same way as unit vectors, so opposite
		/// directions return false, and they overlap partly at one end. With v true, wallSegment's
		/// start must lie on s and s's end on wallSegment; a touch at a single point (p1 equal to
		/// s.p2) does not count. Example: wallSegment (2,0)-(8,0) and s (0,0)-(5,0) give true.
		/// </summary>
		private static bool SegmentsOverlap(WallSegment wallSegment, WallSegment s, bool v)
		{
			Vector2 vs1 = wallSegment.p2.SubtractNormalized(wallSegment.p1);
			Vector2 cs1 = s.p2.SubtractNormalized(s.p1);

			if (!vs1.NearEqual(cs1))
			{
				return false;
			}
			else
			{
				if (v)
				{
					if (!wallSegment.p1.NearEqual(s.p2))
					{
						if (wallSegment.p1.OnLineSegment(s.p1, s.p2) && s.p2.OnLineSegment(wallSegment.p1, wallSegment.p2))
						{
							return true;
						}
					}
				}
				else
				{
					if (!wallSegment.p2.NearEqual(s.p1))
					{
						if (wallSegment.p2.OnLineSegment(s.p1, s.p2) && s.p1.OnLineSegment(wallSegment.p1, wallSegment.p2))
						{
							return true;
						}
					}
				}
			}
			return false;
		}


		/// <summary>
		/// walls[0] is tested against every other wall, so the list must hold at least one item,
		/// and every item is cast to BaseWall. Walls reported as Between are skipped, a None result
		/// is retried with GetIntersectionWith2, and any other result updates wall2 at that
		/// location.
		/// </summary>
		private static void IntersectFirstWithOthers(BaseObjectCollList walls)
		{
			BaseWall wall1 = (BaseWall)walls[0];
			for (int i = 1; i < walls.Count; i++)
			{
				BaseWall wall2 = (BaseWall)walls[i];
				IntersectionLocation il = WallIntersector.GetIntersectionWith(wall2, wall1);
				if (il == IntersectionLocation.Between)
					continue;

				if (il == IntersectionLocation.None)
					il = GetIntersectionWith2(wall2, wall1);				

				if (il != IntersectionLocation.None)
				{
					WallIntersector.UpdateIntersection(wall2, il);
				}
			}				
		}

		

		private static void IntersectWithCollection(BaseWall wall1, BaseObjectCollList collection, bool ignoreende)
		{
			IIBaseObjectEnumerator e = collection.GetEnumerator();
			while (e.MoveNext())
			{
				BaseWall wall2 = (BaseWall)e.Current;
				// A wall is never intersected with itself.
				if (wall2 == wall1)
					continue;

				IntersectionLocation il = WallIntersector.GetIntersectionWith(wall2,wall1);

				// When ignoreende is false, a None or Between result is retried with
				// GetIntersectionWith2, and the wall is skipped if that also gives None or
				// Between. If wall2 already lists wall1 by guid, the old intersection is updated
				// and its record is replaced with the new location.
				if (!ignoreende)
				{
					if (il == IntersectionLocation.None || il == IntersectionLocation.Between)
					{
						il = GetIntersectionWith2(wall2, wall1);
						if (il == IntersectionLocation.None || il == IntersectionLocation.Between)
							continue;
						System.Collections.IEnumerator i = wall2.intersectedWalls.GetEnumerator();
						while (i.MoveNext())
						{
							if (((IntersectionWall)i.Current).WallGuid == wall1.ObjectGuid)
							{
								IntersectionLocation l = WallIntersector.GetIntersectionWith(wall1, wall2);
								WallIntersector.UpdateIntersection(wall2, wall1, l,false);
								wall2.RemoveFromIntersectedWalls(wall1);
								wall2.AddToIntersectedWalls(wall1, il);
								break;
							}
						}
					}
				}

				// A None result reaches the retry below only when ignoreende is true, because the
				// branch above already excluded None. Between results are left alone.
				if (il != IntersectionLocation.Between)
				{
					if (il == IntersectionLocation.None)
						il = GetIntersectionWith2(wall2, wall1);

					if (il != IntersectionLocation.None)
					{
						// Walls for which isBuildObjComp returns true are skipped instead of
						// updated.
						if (isBuildObjComp(wall2, il, collection))
							continue;

						WallIntersector.UpdateIntersection(wall2, il);
					}
				}
			}
		}

		private static BaseWall FindNextWallByAngle(BaseWall wall1, IntersectionLocation Loc, 
			BaseObjectCollList walllist1, BaseObjectCollList walllist2, bool option)
		{
			// The method returns the unvisited wall in walllist1 with the smallest positive turn
			// from wall1, and records it in walllist2 as visited. The base angle uses wall1's
			// direction, reversed when Loc is End.
			BaseWall resultwall = null;
			double baseangle;
			baseangle = wall1.Direction.Angle;
			if (Loc==(IntersectionLocation.End))
			{
				baseangle = wall1.Direction.Inverted().Angle;
			}
			// Negative or near-zero angles get 2π added, so 0 becomes 2π and -π/2 becomes 3π/2.
			if (baseangle < 0 || Util.NearZero(baseangle, Tolerance))
			{
				baseangle = Math.PI + (Math.PI + baseangle);
			}
			double tempangle = Math.PI * 2;
			IIBaseObjectEnumerator enm = walllist1.GetEnumerator();
			while (enm.MoveNext())
			{
				BaseWall wall2 = (BaseWall)enm.Current;
				if (wall2 != wall1)
				{
					if (walllist2.Contains(wall2))
					{
						continue;
					}
					// The location first comes from the overload given true, and is retried with
					// false if the result is None or Between. A candidate met at its End has its
					// direction reversed before measuring.
					IntersectionLocation il = WallIntersector.GetIntersectionWith(wall2, wall1, walllist1, true);
					if (il == IntersectionLocation.None || il == IntersectionLocation.Between)
					{
						il = WallIntersector.GetIntersectionWith(wall2, wall1, walllist1, false);
					}

					bool skipInvert = false;
					double temp = wall2.Direction.Angle;
					if (il == IntersectionLocation.End && !skipInvert)
					{
						temp = wall2.Direction.Inverted().Angle;
					}

					if (temp <= 0)
					{
						temp = Math.PI + (Math.PI + temp);
					}

					// The turn is wrapped into (0, 2π]. Example: base π/2 and a candidate at π
					// give π/2, while a candidate at 0 (taken as 2π) gives 3π/2. A candidate with
					// the same angle as the base gives 2π and can never win the strict comparison
					// against the starting 2π.
					temp -= baseangle;
					if (temp <= 0)
					{
						temp = Math.PI * 2 + temp;
					}
					if (temp < tempangle)
					{
						resultwall = wall2;
						tempangle = temp;
					}
				}
			}
			if (resultwall != null)
			{
				walllist2.Add(resultwall);
			}
			return resultwall;
		}

		private static BaseWall FindNextAdjacentWall(BaseWall wall1, BaseObjectCollList walls, BaseObjectCollList visited, double baseAngle, bool option)
		{
			// This matches FindNextWallByAngle, except the caller supplies baseAngle. The location
			// tries GetIntersectionWith, then GetNearIntersectionWith, then GetIntersectionWith2
			// while the result stays None or Between.
			double ta = Math.PI * 2;
			BaseWall resultwall = null;
			IIBaseObjectEnumerator enm = walls.GetEnumerator();
			while (enm.MoveNext())
			{
				BaseWall wall2 = (BaseWall)enm.Current;
				if (wall2 != wall1)
				{
					if (visited.Contains(wall2))
					{
						continue;
					}

					IntersectionLocation il = WallIntersector.GetIntersectionWith(wall2, wall1);
					if (il == IntersectionLocation.None || il == IntersectionLocation.Between)
					{
						il = WallIntersector.GetNearIntersectionWith(wall2, wall1);
					}
					if (il == IntersectionLocation.None || il == IntersectionLocation.Between)
					{
						il = GetIntersectionWith2(wall2, wall1);
					}
					double angle = wall2.Direction.Angle;
					if (il == IntersectionLocation.End)
					{
						angle = wall2.Direction.Inverted().Angle;
					}
					if (angle <= 0)
					{
						angle = Math.PI + (Math.PI + angle);
					}
					angle -= baseAngle;
					if (angle <= 0)
					{
						angle += Math.PI * 2;
					}
					if (angle < ta)
					{
						resultwall = wall2;
						ta = angle;
					}
				}
			}
			// Only the chosen wall is added to visited, and null is returned when every other wall
			// is already visited.
			if (resultwall != null)
			{
				int index = visited.Add(resultwall);
			}
			return resultwall;
		}


		private static void UpdateIntersection(WallSegment _seg1, WallSegment _seg2, IntersectionLocation _loc1, IntersectionLocation _loc2)
		{
			// The owners are needed because the end caps use their TopViewEdges corners and are
			// appended to their side lists.
			BaseWall wall1 = _seg1.WallSide.Owner;
			BaseWall wall2 = _seg2.WallSide.Owner;
			WallSegment boundary = null;

			Vector2 vec1 = _seg1.p2.SubtractNormalized(_seg1.p1);
			Vector2 vec2 = _seg2.p2.SubtractNormalized(_seg1.p1);

			// For collinear segments, seg1's end is snapped onto seg2's start, and the two are
			// chained directly, with no end cap. vec2 runs from seg1's start to seg2's end, so
			// this asks whether seg2 ends on seg1's line, not merely whether it is parallel.
			if (vec1.NearEqual(vec2, Tolerance) || vec1.NearEqual(vec2.Inverted(), Tolerance))
			{
				_seg1.p2.CopyValuesFrom(_seg2.p1);
				WallIntersector.ConnectSegments(_seg1, _seg2);
			}
			else
			{

				Intersection2.LineIntersectionResult Lir;

				// If seg1 starts left of seg2, a cap is added on wall2: from TopViewEdges[3] to
				// [0] on side 3 at a Beginning, or from [1] to [2] on side 1 at an End. It is
				// skipped when seg1's end already sits on that corner, and any other location adds
				// nothing.
				if (_seg2.OnLeftSide(_seg1.p1))
				{
					switch (_loc2)
					{
						case IntersectionLocation.Beginning:
							if (!Util.NearZero(_seg1.p2.GetDistanceTo(wall2.TopViewEdges[0])))
							{
								boundary = new WallSegment(wall2.WallSides[3], wall2.TopViewEdges[3], wall2.TopViewEdges[0]);
								Lir = Intersection2.IntersectionTwoLines(boundary, _seg1);
								// If the cap line meets seg1, both the cap's start and seg1's end
								// move to that point; otherwise the cap's start snaps to seg1's
								// end. The chain is then seg1, cap, seg2.
								if (Lir.Hit && (Lir.Type == Intersection2.LineIntersectionType.IntersectSegments || 
									Lir.Type == Intersection2.LineIntersectionType.IntersectOnAny))
								{
									boundary.p1.CopyValuesFrom(Lir.IntersectionPoint);
									_seg1.p2.CopyValuesFrom(Lir.IntersectionPoint);
								}
								else
									boundary.p1.CopyValuesFrom(_seg1.p2);

								WallIntersector.ConnectSegments(_seg1, boundary);

								WallIntersector.ConnectSegments(boundary, _seg2);

								int ua = wall2.WallSides[3].Segments.Add(boundary);
							}
							break;
						case IntersectionLocation.End:
							if (!Util.NearZero(_seg1.p2.GetDistanceTo(wall2.TopViewEdges[2])))
							{
								boundary = new WallSegment(wall2.WallSides[1], wall2.TopViewEdges[1], wall2.TopViewEdges[2]);
								Lir = Intersection2.IntersectionTwoLines(boundary, _seg1);

								if (Lir.Hit && (Lir.Type == Intersection2.LineIntersectionType.IntersectSegments ||
									Lir.Type == Intersection2.LineIntersectionType.IntersectOnAny))
								{
									boundary.p1.CopyValuesFrom(Lir.IntersectionPoint);
									_seg1.p2.CopyValuesFrom(Lir.IntersectionPoint);
								}
								else
									boundary.p1.CopyValuesFrom(_seg1.p2);

								WallIntersector.ConnectSegments(_seg1, boundary);

								WallIntersector.ConnectSegments(boundary, _seg2);

								int ua = wall2.WallSides[1].Segments.Add(boundary);
							}
							break;
					}
				}



				// This mirrors the block above for wall1, moving the cap's end and seg2's start.
				// Both blocks can run in one call, each adding its own cap, because boundary is
				// simply reassigned.
				if (_seg1.OnLeftSide(_seg2.p1))
				{
					switch (_loc1)
					{						
						case IntersectionLocation.Beginning:
							if (!Util.NearZero(_seg2.p1.GetDistanceTo(wall1.TopViewEdges[0])))
							{
								boundary = new WallSegment(wall1.WallSides[3], wall1.TopViewEdges[3], wall1.TopViewEdges[0]);
								Lir = Intersection2.IntersectionTwoLines(boundary, _seg2);

								if (Lir.Hit && (Lir.Type == Intersection2.LineIntersectionType.IntersectSegments ||
									Lir.Type == Intersection2.LineIntersectionType.IntersectOnAny))
								{
									boundary.p2.CopyValuesFrom(Lir.IntersectionPoint);
									_seg2.p1.CopyValuesFrom(Lir.IntersectionPoint);
								}
								else
									boundary.p2.CopyValuesFrom(_seg2.p1);

								WallIntersector.ConnectSegments(_seg1, boundary);

								WallIntersector.ConnectSegments(boundary, _seg2);

								int ua = wall1.WallSides[3].Segments.Add(boundary);
							}
							break;
						case IntersectionLocation.End:
							if (!Util.NearZero(_seg2.p1.GetDistanceTo(wall1.TopViewEdges[2])))
							{
								boundary = new WallSegment(wall1.WallSides[1], wall1.TopViewEdges[1], wall1.TopViewEdges[2]);
								Lir = Intersection2.IntersectionTwoLines(boundary, _seg2);
								if (Lir.Hit && (Lir.Type == Intersection2.LineIntersectionType.IntersectSegments ||
									Lir.Type == Intersection2.LineIntersectionType.IntersectOnAny))
								{
									boundary.p2.CopyValuesFrom(Lir.IntersectionPoint);
									_seg2.p1.CopyValuesFrom(Lir.IntersectionPoint);
								}
								else
									boundary.p2.CopyValuesFrom(_seg2.p1);

								WallIntersector.ConnectSegments(_seg1, boundary);

								WallIntersector.ConnectSegments(boundary, _seg2);

								wall1.WallSides[1].Segments.Add(boundary);
							}
							break;
					}
				}
			}
		}
	}
}
