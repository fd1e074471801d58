/*
 * Trims the top-view outline of each wall on a layer so that walls meeting at their ends or along
 * their sides share corners instead of overlapping. Each wall's four corners in
 * TopViewEdgesIntersected are the starting shape: 0 and 3 at the beginning, 1 and 2 at the end.
 * The result goes into InnerPoly. IntersectAll groups each wall's neighbours by where they meet
 * it, lets IntersectJunction join one pair through JoinCorners and clip the rest in
 * AdjustNeighbourWalls, then resyncs side segments. Per-end handled flags on each wall keep a
 * junction from being reworked within one pass.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// Holds only static members. The public entry points AddOneWall, RemoveOneWall, UpdateOneWall
	/// and the two IntersectAll overloads work on the walls of one BFoil and report changed walls
	/// through the caller's affectedWalls list.
	/// </summary>
	public sealed class WallLayoutIntersector
	{
		/// <summary>
		/// Private, so the class is never instantiated.
		/// </summary>
		private WallLayoutIntersector()
		{
		}

		/// <summary>
		/// Tolerance for direction matching in JoinCorners, for point cleanup in IntersectAll and
		/// for end-point checks in SyncNeighbourSegments.
		/// </summary>
		private static readonly double Tolerance = 0.01;

		/// <summary>
		/// Keeps the list free of duplicates. Callers rely on this so that a wall reached through
		/// several neighbours is joined and reported only once.
		/// </summary>
		private static void AddUnique(BaseWall wall, BaseObjectCollList walls)
		{
			if (!walls.Contains(wall))
			{
				walls.Add(wall);
			}
		}

		/// <summary>
		/// Gathers every BaseWall of the foil except DivideRoomWall instances and clears all three
		/// handled flags on each one. It must therefore run before any pass that reads those flags.
		/// Non-wall objects are skipped, and an empty foil yields an empty list.
		/// </summary>
		private static BaseObjectCollList CollectWalls(BFoil foil)
		{
			BaseObjectCollList bWalls = new BaseObjectCollList();
			// The foil is treated as a BGroup. A foil of another type throws InvalidCastException
			// here.
			foreach (BaseObject bo in ((BGroup)foil).BaseObjectList)
			{
				BaseWall w = bo as BaseWall;
				if (null != w)
				{
					// DivideRoomWall instances take part in no join and keep their flags as they
					// are.
					if (!(w is DivideRoomWall))
					{
						w.intersectionHandled = false;
						w.intersectionHandledBeginning = false;
						w.intersectionHandledEnd = false;
						AddUnique(w, bWalls);
					}
				}
			}
			return bWalls;
		}

		/// <summary>
		/// True when IsPointOfPoly accepts every point of other. When other has no points the loop
		/// never runs and the result is true.
		/// </summary>
		private static bool ContainsAllPoints(Poly2 poly, Poly2 other)
		{
			int num = 0;
			while (num < other.PointCount)
			{
				if (!poly.IsPointOfPoly(other.Points[num], true))
				{
					return false;
				}
				num++;
			}
			return true;
		}

		/// <summary>
		/// Finds the first entry for other in wall's intersectedWalls by GUID and returns its
		/// location. That location is the place on wall (Beginning, End or Between) where other
		/// meets it, so swapping the arguments can give a different answer. None means wall has no
		/// record of other.
		/// </summary>
		private static IntersectionLocation GetIntersectionLocation(BaseWall wall, BaseWall other)
		{
			foreach (IntersectionWall iw in wall.intersectedWalls)
			{
				if (iw.WallGuid == other.ObjectGuid)
				{
					return iw.Location;
				}
			}
			return IntersectionLocation.None;
		}

		/// <summary>
		/// Classifies the whole wall. It starts as CompleteOuter and becomes PartialOuter for an
		/// outer wall that is also a room wall. It becomes Inner when IsInnerWall holds, or when
		/// sides 0 and 2 each have at least one segment marked IsInside. Example: an outer room
		/// wall with inside segments on both sides ends as Inner, because the later checks override
		/// the earlier ones.
		/// </summary>
		private static BuildingWallType GetWallType(BaseWall wall)
		{
			BuildingWallType mWallType = BuildingWallType.CompleteOuter;
			if (wall.IsOuterWall())
			{
				if (wall.IsRoomWall())
				{
					mWallType = BuildingWallType.PartialOuter;
				}
			}
			bool flag = false;
			bool flag2 = false;
			foreach (WallSegment e in wall.WallSides[0].Segments)
			{
				if (e.IsInside)
				{
					flag = true;
				}
			}
			foreach (WallSegment e in wall.WallSides[2].Segments)
			{
				if (e.IsInside)
				{
					flag2 = true;
				}
			}
			if (wall.IsInnerWall())
			{
				mWallType = BuildingWallType.Inner;
			}
			if (!wall.IsInnerWall() && flag && flag2)
			{
				mWallType = BuildingWallType.Inner;
			}
			return mWallType;
		}

		/// <summary>
		/// Same starting classification as the whole-wall version. Here Inner is decided by
		/// IsInnerWall(atBeginning) alone, and the side segments are not examined.
		/// </summary>
		private static BuildingWallType GetWallType(BaseWall wall, bool atBeginning)
		{
			BuildingWallType mWallType = BuildingWallType.CompleteOuter;
			if (wall.IsOuterWall())
			{
				if (wall.IsRoomWall())
				{
					mWallType = BuildingWallType.PartialOuter;
				}
			}
			if (wall.IsInnerWall(atBeginning))
			{
				mWallType = BuildingWallType.Inner;
			}
			return mWallType;
		}

		/// <summary>
		/// Two walls may be joined when their types are equal, or when one is CompleteOuter and the
		/// other PartialOuter. Inner never pairs with either outer type.
		/// </summary>
		private static bool AreCompatibleTypes(BuildingWallType first, BuildingWallType second)
		{
			if (first == second)
			{
				return true;
			}
			if (first == BuildingWallType.CompleteOuter && second == BuildingWallType.PartialOuter || first == BuildingWallType.PartialOuter && second == BuildingWallType.CompleteOuter)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Intersects the line through wall's corners start and end with the line through other's
		/// corners otherStart and otherEnd, both taken from TopViewEdgesIntersected. It returns
		/// null when IntersectionTwoLines reports no hit, and JoinPair treats that null as a failed
		/// join.
		/// </summary>
		private static Vector2 IntersectEdges(BaseWall wall, int start, int end, BaseWall other, int otherStart, int otherEnd)
		{
			Intersection2.LineIntersectionResult li = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[start], wall.TopViewEdgesIntersected[end], other.TopViewEdgesIntersected[otherStart], other.TopViewEdgesIntersected[otherEnd]);
			if (li.Hit)
			{
				return li.IntersectionPoint;
			}
			return null;
		}

		/// <summary>
		/// Returns the first of the wall's four corners that nearly equals either given point, or
		/// -1 if none does. Only the index comes back, so the caller does not learn which of the
		/// two points matched.
		/// </summary>
		private static int FindEdgeIndex(Vector2 first, Vector2 second, BaseWall wall)
		{
			for (int i = 0; i < 4; i++)
			{
				if (wall.TopViewEdgesIntersected[i].NearEqual(first) || wall.TopViewEdgesIntersected[i].NearEqual(second))
				{
					return i;
				}
			}
			return -1;
		}

		private static void ScanJunction(BaseObjectCollList walls)
		{
			Poly2 poly = new Poly2();
			BaseWall baseWall = (BaseWall)walls[0];
			for (int num2 = 0; num2 < 4; num2++)
			{
				int i = 1;
				while (i < walls.Count)
				{
					for (int j = 0; j < 4; j++)
					{
					}
					i++;
				}
			}
		}

		/// <summary>
		/// Looks at wall's chosen end, corners 0 and 3 at the beginning or 1 and 2 at the end, and
		/// finds the corner of first and of second that touches it. If those two neighbours'
		/// InnerPoly points coincide, that shared point is added to wall's outline. The result is
		/// false, with no change, when a corner is missing, when the neighbours' points differ, or
		/// when the point already equals one of wall's end corners.
		/// </summary>
		private static bool InsertSharedCorner(BaseWall wall, BaseWall first, BaseWall second, bool atBeginning)
		{
			Vector2 vector = null;
			int num;
			int num2;
			if (atBeginning)
			{
				num = FindEdgeIndex(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], first);
				num2 = FindEdgeIndex(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3], second);
			}
			else
			{
				num = FindEdgeIndex(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], first);
				num2 = FindEdgeIndex(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2], second);
			}
			if (num < 0 || num2 < 0)
			{
				return false;
			}
			if (!first.InnerPoly.Points[num].NearEqual(second.InnerPoly.Points[num2]))
			{
				return false;
			}
			vector = first.InnerPoly.Points[num];
			if (atBeginning)
			{
				if (!wall.InnerPoly.Points[0].NearEqual(vector))
				{
					if (!wall.InnerPoly.Points[wall.InnerPoly.PointCount - 1].NearEqual(vector))
					{
						// Appending puts the point after the last point, so on the closed outline
						// it sits on the closing edge next to corner 0.
						wall.InnerPoly.Points.Add(vector);
						return true;
					}
				}
			}
			else if (!wall.InnerPoly.Points[1].NearEqual(vector))
			{
				if (!wall.InnerPoly.Points[2].NearEqual(vector))
				{
					// Index 2 places the point between end corners 1 and 2.
					wall.InnerPoly.Points.Insert(2, vector);
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Acts only when exactly two neighbours meet at this end. If both neighbours have the same
		/// whole-wall type and wall's type differs from it, wall receives their shared corner
		/// through InsertSharedCorner. Example: an Inner wall meeting two CompleteOuter walls gains
		/// the corner those two share. Any other count or mix of types leaves the outline
		/// unchanged.
		/// </summary>
		private static void HandleTwoWallJunction(BaseWall wall, BaseObjectCollList others, bool atBeginning)
		{
			if (others.Count != 2)
			{
				return;
			}
			BuildingWallType buildingWallType = GetWallType(wall);
			BaseWall baseWall2 = (BaseWall)others[0];
			BuildingWallType buildingWallType2 = GetWallType(baseWall2);
			BaseWall baseWall3 = (BaseWall)others[1];
			BuildingWallType buildingWallType3 = GetWallType(baseWall3);
			if (buildingWallType2 != buildingWallType3)
			{
				return;
			}
			if (buildingWallType == buildingWallType2 || buildingWallType == buildingWallType3)
			{
				return;
			}
			InsertSharedCorner(wall, baseWall2, baseWall3, atBeginning);
		}

		/// <summary>
		/// Index of the first InnerPoly point nearly equal to point, or -1. ResetEnd needs a search
		/// because earlier trimming can insert extra points between corners.
		/// </summary>
		private static int FindInnerPointIndex(BaseWall wall, Vector2 point)
		{
			int num = 0;
			while (num < wall.InnerPoly.PointCount)
			{
				if (wall.InnerPoly.Points[num].NearEqual(point))
				{
					return num;
				}
				num++;
			}
			return -1;
		}

		/// <summary>
		/// Copies poly into wall's InnerPoly, rotated so that the point matching the wall's current
		/// InnerPoly[pointIndex] keeps that index. Example: poly has 5 points, the match is at 0
		/// and pointIndex is 1. The start becomes 4, giving the order 4,0,1,2,3, so the matched
		/// point lands at index 1. If nothing matches, the wall is left as it was.
		/// </summary>
		private static void ApplyRotatedPoly(BaseWall wall, Poly2 poly, int pointIndex)
		{
			int num = -1;
			int num2 = 0;
			while (num2 < poly.PointCount)
			{
				if (poly.Points[num2].NearEqual(wall.InnerPoly.Points[pointIndex]))
				{
					num = num2;
					break;
				}
				num2++;
			}
			if (num < 0)
			{
				return;
			}
			// Steps back pointIndex places from the match, wrapping from 0 to PointCount - 1, to
			// find where the rotated copy starts.
			int num3 = pointIndex;
			for (; num3 > 0; num3--)
			{
				num--;
				if (num < 0)
				{
					num = poly.PointCount - 1;
				}
			}
			Poly2 rotated = new Poly2();
			num3 = num;
			int num4 = 0;
			while (num4 < poly.PointCount)
			{
				rotated.Points.Add(poly.Points[num3]);
				num3++;
				if (num3 >= poly.PointCount)
				{
					num3 = 0;
				}
				num4++;
			}
			wall.InnerPoly.CopyValuesFrom(rotated);
		}

		/// <summary>
		/// Puts one end of the outline back onto the TopViewEdgesIntersected corners before that
		/// end is clipped again, so earlier trims at that end do not pile up. A four-point outline
		/// just has corners 0 and 3 (beginning) or 1 and 2 (end) overwritten. A longer outline also
		/// loses the points that trimming inserted at that end.
		/// </summary>
		private static void ResetEnd(BaseWall wall, bool atBeginning)
		{
			if (wall.InnerPoly.PointCount == 4)
			{
				if (atBeginning)
				{
					wall.InnerPoly.Points[0].CopyValuesFrom(wall.TopViewEdgesIntersected[0]);
					wall.InnerPoly.Points[3].CopyValuesFrom(wall.TopViewEdgesIntersected[3]);
					return;
				}
				wall.InnerPoly.Points[1].CopyValuesFrom(wall.TopViewEdgesIntersected[1]);
				wall.InnerPoly.Points[2].CopyValuesFrom(wall.TopViewEdgesIntersected[2]);
				return;
			}
			if (atBeginning)
			{
				// Beginning with extra points: once corner 3 is found at index num, every point
				// after it belongs to the beginning edge and is dropped. Example: points 0,1,2,3,x
				// with corner 3 at index 3 lose x and become four points again.
				int num = FindInnerPointIndex(wall, wall.TopViewEdgesIntersected[3]);
				if (-1 != num)
				{
					wall.InnerPoly.Points[0].CopyValuesFrom(wall.TopViewEdgesIntersected[0]);
					wall.InnerPoly.Points[num].CopyValuesFrom(wall.TopViewEdgesIntersected[3]);
					if (num < wall.InnerPoly.PointCount - 1)
					{
						for (int i = wall.InnerPoly.PointCount - 1; i > num; i--)
						{
							wall.InnerPoly.Points.RemoveAt(wall.InnerPoly.PointCount - 1);
						}
					}
				}
				else
				{
					// When corner 3 cannot be found, corner 0 is searched instead. Index 3 is then
					// taken as the beginning's far corner, and everything after index 3 is
					// removed.
					num = FindInnerPointIndex(wall, wall.TopViewEdgesIntersected[0]);
					if (-1 != num)
					{
						wall.InnerPoly.Points[3].CopyValuesFrom(wall.TopViewEdgesIntersected[3]);
						wall.InnerPoly.Points[num].CopyValuesFrom(wall.TopViewEdgesIntersected[0]);
						num = 3;
						if (num < wall.InnerPoly.PointCount - 1)
						{
							for (int j = wall.InnerPoly.PointCount - 1; j > num; j--)
							{
								wall.InnerPoly.Points.RemoveAt(wall.InnerPoly.PointCount - 1);
							}
						}
					}
				}
			}
			else
			{
				// End with extra points: corner 2 is found at index num, and the num - 2 points
				// between index 1 and num are removed at index 2. Example: 0,1,x,y,2,3 has corner
				// 2 at index 4, so two removals at index 2 leave 0,1,2,3.
				int num = FindInnerPointIndex(wall, wall.TopViewEdgesIntersected[2]);
				if (-1 != num)
				{
					wall.InnerPoly.Points[1].CopyValuesFrom(wall.TopViewEdgesIntersected[1]);
					wall.InnerPoly.Points[num].CopyValuesFrom(wall.TopViewEdgesIntersected[2]);
					if (2 < num)
					{
						for (int j = num - 1; j > 1; j--)
						{
							wall.InnerPoly.Points.RemoveAt(2);
						}
					}
				}
				else
				{
					// When corner 2 cannot be found, the search keys on corner 1. Corner 2 is
					// reset at index 2, and num - 2 removals at index 1 take out the points that
					// sit before corner 1's index.
					num = FindInnerPointIndex(wall, wall.TopViewEdgesIntersected[1]);
					if (-1 != num)
					{
						wall.InnerPoly.Points[2].CopyValuesFrom(wall.TopViewEdgesIntersected[2]);
						wall.InnerPoly.Points[num].CopyValuesFrom(wall.TopViewEdgesIntersected[1]);
						if (1 < num)
						{
							for (int j = num - 1; j > 1; j--)
							{
								wall.InnerPoly.Points.RemoveAt(1);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// True when, for every ordered pair of distinct walls, the absolute difference of their
		/// direction angles lies within 0.001 of 0, π/2, π, 3π/2, 2π or 3π. Example: directions 0
		/// and π/2 pass, while 0 and π/4 make the whole set fail. Fewer than two walls give true.
		/// </summary>
		private static bool AllWallsOrthogonal(BaseObjectCollList walls)
		{
			foreach (BaseObject bo in walls)
			{
				BaseWall baseWall = (BaseWall)bo;
				foreach (BaseObject bo2 in walls)
				{
					BaseWall baseWall2 = (BaseWall)bo2;
					if (baseWall == baseWall2)
					{
						continue;
					}
					double num = Util.Abs(baseWall.Direction.Angle - baseWall2.Direction.Angle);
					if (!Util.NearZero(num, 0.001) && !Util.NearEqual(num, 1.5707963267948966, 0.001) && !Util.NearEqual(num, 3.141592653589793, 0.001) && !Util.NearEqual(num, 6.283185307179586, 0.001) && !Util.NearEqual(num, 9.42477796076938, 0.001) && !Util.NearEqual(num, 4.71238898038469, 0.001))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Thins out the intersection points so that consecutive points running along an edge of
		/// poly rather than across it are dropped. In the first pass, the second point of any
		/// consecutive pair that lies on the same poly edge is marked. Marked points are removed
		/// from points at the end. Lists of zero or one point are left alone.
		/// </summary>
		private static void RemoveCollinearPoints(Poly2 poly, Vector2List points)
		{
			if (points.Count <= 1)
			{
				return;
			}
			Vector2List vector2List = new Vector2List();
			int i = 0;
			while (i < poly.PointCount)
			{
				int num = i + 1;
				if (num >= poly.PointCount)
				{
					num = 0;
				}
				for (int j = 0; j < points.Count - 1; j++)
				{
					if (points[j].OnLineSegment(poly.Points[i], poly.Points[num], true))
					{
						if (points[j + 1].OnLineSegment(poly.Points[i], poly.Points[num], true))
						{
							if (!vector2List.Contains(points[j + 1]))
							{
								vector2List.Add(points[j + 1]);
							}
						}
					}
				}
				i++;
			}
			// The parallel-offset test runs only when the on-edge test marked nothing. It marks
			// the second point of a pair lying on the same side of an edge at equal distance.
			if (vector2List.Count == 0)
			{
				i = 0;
				while (i < poly.PointCount)
				{
					int num = i + 1;
					if (num >= poly.PointCount)
					{
						num = 0;
					}
					for (int k = 0; k < points.Count - 1; k++)
					{
						Line2 line = new Line2(poly.Points[i], poly.Points[num]);
						if (line.OnLeftSide(points[k]) && line.OnLeftSide(points[k + 1]))
						{
							double num2 = line.GetDistanceTo(points[k]);
							double distanceTo = line.GetDistanceTo(points[k + 1]);
							// The pair is skipped when either distance is near zero or the two
							// distances differ. A point lying on the edge's line therefore never
							// counts as running parallel to it.
							if (Util.NearZero(num2) || Util.NearZero(distanceTo) || !Util.NearEqual(num2, distanceTo) || vector2List.Contains(points[k + 1]))
							{
								continue;
							}
							vector2List.Add(points[k + 1]);
							continue;
						}
						if (!line.OnLeftSide(points[k]) && !line.OnLeftSide(points[k + 1]))
						{
							double num2 = line.GetDistanceTo(points[k]);
							double distanceTo = line.GetDistanceTo(points[k + 1]);
							if (!Util.NearZero(num2) && !Util.NearZero(distanceTo))
							{
								if (Util.NearEqual(num2, distanceTo))
								{
									if (!vector2List.Contains(points[k + 1]))
									{
										vector2List.Add(points[k + 1]);
									}
								}
							}
						}
					}
					i++;
				}
			}
			foreach (Vector2 vector2 in vector2List)
			{
				points.Remove(vector2);
			}
		}

		/// <summary>
		/// Runs after first and second have been joined and reshapes each other wall in walls that
		/// meets first with its beginning or end. The obstacle is the union of the pair's outlines,
		/// minus pieces without area. Each such wall has that end reset, its outline minus the
		/// obstacle becomes its new InnerPoly, and the flag for that end is set. Because every
		/// non-pair wall is then added to the obstacle, the result depends on the order of walls.
		/// </summary>
		private static void AdjustNeighbourWalls(BaseWall first, BaseWall second, BaseObjectCollList walls)
		{
			Poly2List poly2List = Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, first.InnerPoly, second.InnerPoly);
			if (poly2List == null || poly2List.Count < 1)
			{
				return;
			}
			Poly2List poly2List2 = new Poly2List();
			int num = 0;
			foreach (Poly2 poly in poly2List)
			{
				// Pieces with two or fewer points enclose no area and are removed. If nothing with
				// area remains, the neighbours are not touched.
				if (poly.PointCount <= 2)
				{
					poly2List2.Add(poly);
				}
			}
			foreach (Poly2 poly2 in poly2List2)
			{
				poly2List.Remove(poly2);
			}
			if (poly2List == null || poly2List.Count < 1)
			{
				return;
			}
			// Decided once for the whole set, before any wall is reshaped.
			bool flag = AllWallsOrthogonal(walls);
			foreach (BaseObject bo in walls)
			{
				BaseWall baseWall = (BaseWall)bo;
				if (baseWall == first || baseWall == second)
				{
					continue;
				}
				// Only walls that meet first with their beginning or end are reshaped. Walls
				// recording first as Between, or not at all, pass through unchanged but still join
				// the obstacle below.
				IntersectionLocation intersectionLocation = GetIntersectionLocation(baseWall, first);
				if (intersectionLocation == IntersectionLocation.Beginning)
				{
					// The beginning is reset first so that clipping starts from the
					// TopViewEdgesIntersected corners rather than from an earlier result.
					ResetEnd(baseWall, true);
					Line2 line = new Line2(baseWall.TopViewEdgesIntersected[1], baseWall.TopViewEdgesIntersected[0]);
					Line2 line2 = new Line2(baseWall.TopViewEdgesIntersected[2], baseWall.TopViewEdgesIntersected[3]);
					Vector2List vector2List = poly2List[num].IntersectLine(line, false);
					Vector2List vector2List2 = poly2List[num].IntersectLine(line2, false);
					if (flag)
					{
						RemoveCollinearPoints(poly2List[num], vector2List);
						RemoveCollinearPoints(poly2List[num], vector2List2);
					}
					Vector2 p = new Vector2(baseWall.TopViewEdgesIntersected[0]);
					Vector2 p2 = new Vector2(baseWall.TopViewEdgesIntersected[3]);
					Poly2 poly2 = new Poly2(baseWall.InnerPoly);
					poly2.Points[0].CopyValuesFrom(p);
					poly2.Points[poly2.PointCount - 1].CopyValuesFrom(p2);
					// The copy, with its beginning corners restored, minus the obstacle gives the
					// part of this wall outside the joined pair.
					Poly2List poly2List3 = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(poly2), poly2List);
					if (poly2List3 != null && poly2List3.Count > 0)
					{
						// A single remaining piece is used as it is. With several pieces, the
						// first one with area whose center lies inside the wall's current outline
						// is taken.
						if (poly2List3.Count == 1)
						{
							// pointIndex 1 keeps end corner 1, which a beginning clip does not
							// move, at index 1, so the corner order of the outline survives the
							// clip.
							ApplyRotatedPoly(baseWall, poly2List3[0], 1);
						}
						else
						{
							foreach (Poly2 poly3 in poly2List3)
							{
								if (poly3.PointCount > 2)
								{
									Vector2 center = poly3.GetCenter();
									if (baseWall.InnerPoly.IsPointInside(center, false, false))
									{
										ApplyRotatedPoly(baseWall, poly3, 1);
										break;
									}
								}
							}
						}
					}
					baseWall.intersectionHandledBeginning = true;
				}
				// Mirror of the beginning branch for walls whose end meets first. Corners 1 and 2
				// are restored, and the rotation keeps corner 0 at index 0.
				if (intersectionLocation == IntersectionLocation.End)
				{
					ResetEnd(baseWall, false);
					Line2 line3 = new Line2(baseWall.TopViewEdgesIntersected[0], baseWall.TopViewEdgesIntersected[1]);
					Line2 line4 = new Line2(baseWall.TopViewEdgesIntersected[3], baseWall.TopViewEdgesIntersected[2]);
					Vector2List vector2List3 = poly2List[num].IntersectLine(line3, false);
					Vector2List vector2List2 = poly2List[num].IntersectLine(line4, false);
					if (flag)
					{
						RemoveCollinearPoints(poly2List[num], vector2List3);
						RemoveCollinearPoints(poly2List[num], vector2List2);
					}
					Vector2 p3 = new Vector2(baseWall.TopViewEdgesIntersected[1]);
					Vector2 p4 = new Vector2(baseWall.TopViewEdgesIntersected[2]);
					Poly2 poly4 = new Poly2(baseWall.InnerPoly);
					poly4.Points[1].CopyValuesFrom(p3);
					poly4.Points[2].CopyValuesFrom(p4);
					Poly2List poly2List4 = Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(poly4), poly2List);
					if (poly2List4 != null && poly2List4.Count > 0)
					{
						if (poly2List4.Count == 1)
						{
							ApplyRotatedPoly(baseWall, poly2List4[0], 0);
						}
						else
						{
							foreach (Poly2 poly5 in poly2List4)
							{
								if (poly5.PointCount > 2)
								{
									Vector2 center2 = poly5.GetCenter();
									if (baseWall.InnerPoly.IsPointInside(center2, false, false))
									{
										ApplyRotatedPoly(baseWall, poly5, 0);
										break;
									}
								}
							}
						}
					}
					baseWall.intersectionHandledEnd = true;
				}
				// Every non-pair wall, reshaped or not, is added to the obstacle, so walls later
				// in the list are also clipped against it.
				poly2List = Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, new Poly2Ex(baseWall.InnerPoly), poly2List);
			}
		}

		/// <summary>
		/// Gives every wall that is not in affectedWalls its outline back from
		/// TopViewEdgesIntersected.
		/// </summary>
		private static void ResetUnaffectedWalls(BaseObjectCollList walls, BaseObjectCollList affectedWalls)
		{
			foreach (BaseObject bo in walls)
			{
				BaseWall baseWall = (BaseWall)bo;
				if (!affectedWalls.Contains(baseWall))
				{
					baseWall.InnerPoly.CopyValuesFrom(baseWall.TopViewEdgesIntersected);
				}
			}
		}

		/// <summary>
		/// Sets one end's flag, then recomputes intersectionHandled so it is true only when both
		/// ends are handled. Example: marking the end of a wall whose beginning is already handled
		/// makes the whole wall handled.
		/// </summary>
		private static void SetHandled(BaseWall wall, bool atBeginning, bool handled)
		{
			if (atBeginning)
			{
				wall.intersectionHandledBeginning = handled;
			}
			else
			{
				wall.intersectionHandledEnd = handled;
			}
			wall.intersectionHandled = false;
			if (wall.intersectionHandledBeginning && wall.intersectionHandledEnd)
			{
				wall.intersectionHandled = true;
			}
		}

		private static void CheckOuterWallJunction(BaseWall wall, BaseObjectCollList others, bool atBeginning)
		{
			if (others.Count < 2)
			{
				return;
			}
			BaseWall baseWall = (BaseWall)others[0];
			if (baseWall.IsInnerWall())
			{
				baseWall = (BaseWall)others[1];
			}
			if (baseWall.IsInnerWall())
			{
				return;
			}
			Vector2 vector = new Vector2(wall.CenterLine.p1);
			Vector2 vector2 = new Vector2(wall.CenterLine.p2);
			if (atBeginning)
			{
				double distanceTo = vector2.GetDistanceTo(wall.TopViewEdgesIntersected[0]);
				double distanceTo2 = vector2.GetDistanceTo(wall.TopViewEdgesIntersected[3]);
				if (distanceTo > distanceTo2)
				{
					Vector2 vector3 = wall.TopViewEdgesIntersected[1].SubtractNormalized(wall.TopViewEdgesIntersected[0]).Perpendiculared();
					return;
				}
				wall.TopViewEdgesIntersected[1].SubtractNormalized(wall.TopViewEdgesIntersected[0]).Perpendiculared();
			}
		}

		/// <summary>
		/// Index of the first corner in TopViewEdgesIntersected that nearly equals point, or -1.
		/// </summary>
		private static int FindCornerIndex(Vector2 point, BaseWall wall)
		{
			for (int num = 0; num < 4; num++)
			{
				if (wall.TopViewEdgesIntersected[num].NearEqual(point))
				{
					return num;
				}
			}
			return -1;
		}

		/// <summary>
		/// Returns the first wall whose two long sides, each extended 2.0 past both ends along the
		/// wall's direction, carry every point of poly. The extension lets points slightly beyond
		/// the corners still count. Returns null if no wall qualifies, and a poly without points
		/// matches the first wall.
		/// </summary>
		private static BaseWall FindWallContaining(BaseObjectCollList walls, Poly2 poly)
		{
			foreach (BaseObject bo in walls)
			{
				BaseWall baseWall = (BaseWall)bo;
				Vector2 v = baseWall.TopViewEdgesIntersected[1].SubtractNormalized(baseWall.TopViewEdgesIntersected[0]);
				Vector2 v2 = baseWall.TopViewEdgesIntersected[0].AddedToPoint(2.0, v.Inverted());
				Vector2 v3 = baseWall.TopViewEdgesIntersected[1].AddedToPoint(2.0, v);
				Vector2 v4 = baseWall.TopViewEdgesIntersected[2].AddedToPoint(2.0, v);
				Vector2 v5 = baseWall.TopViewEdgesIntersected[3].AddedToPoint(2.0, v.Inverted());
				bool flag = true;
				foreach (Vector2 vector in poly.Points)
				{
					if (!vector.OnLineSegment(v2, v3))
					{
						if (!vector.OnLineSegment(v4, v5))
						{
							flag = false;
							break;
						}
					}
				}
				if (flag)
				{
					return baseWall;
				}
			}
			return null;
		}

		/// <summary>
		/// Works out which corners of wall and other meet, and whether the two walls continue in
		/// one line. It first tests four layouts in which the center lines chain end to end. A
		/// passing test fixes the corner pair and sets collinear. Otherwise it matches corners by
		/// position and compares side directions. The outputs are reset on entry, and the result is
		/// false only when no corners coincide.
		/// </summary>
		private static bool FindTouchingCorners(BaseWall wall, BaseWall other, ref int wallCorner, ref int otherCorner, ref bool collinear)
		{
			wallCorner = -1;
			otherCorner = -1;
			collinear = false;
			Line2 line = new Line2(wall.CenterLine);
			Line2 line2 = new Line2(other.CenterLine);
			// In this first chain layout both start points lie between the two end points, so the
			// walls begin at the joint and run apart, and wall's corner 0 pairs with other's
			// corner 3. Any later layout that also passes overwrites the result.
			if (line.p1.OnLineSegment(line.p2, line2.p2))
			{
				if (line2.p1.OnLineSegment(line.p2, line2.p2))
				{
					collinear = true;
					wallCorner = 0;
					otherCorner = 3;
				}
			}
			if (line.p1.OnLineSegment(line.p2, line2.p1))
			{
				if (line2.p2.OnLineSegment(line.p2, line2.p1))
				{
					collinear = true;
					wallCorner = 0;
					otherCorner = 1;
				}
			}
			if (line.p2.OnLineSegment(line.p1, line2.p2))
			{
				if (line2.p1.OnLineSegment(line.p1, line2.p2))
				{
					collinear = true;
					wallCorner = 1;
					otherCorner = 0;
				}
			}
			if (line.p2.OnLineSegment(line.p1, line2.p1))
			{
				if (line2.p2.OnLineSegment(line.p1, line2.p1))
				{
					collinear = true;
					wallCorner = 1;
					otherCorner = 2;
				}
			}
			if (collinear)
			{
				return true;
			}
			// Used when no chain layout matched: a pair of nearly equal corners in
			// TopViewEdgesIntersected sets wallCorner and otherCorner.
			for (int i = 0; i < 4; i++)
			{
				for (int j = 0; j < 4; j++)
				{
					if (wall.TopViewEdgesIntersected[i].NearEqual(other.TopViewEdgesIntersected[j]))
					{
						wallCorner = i;
						otherCorner = j;
						break;
					}
					if (wallCorner > -1 && otherCorner > -1)
					{
						break;
					}
				}
			}
			if (wallCorner < 0 || otherCorner < 0)
			{
				return false;
			}
			Vector2 vector = null;
			// For a matched corner pair, collinear is set when the side leaving wall's corner has
			// the same TopViewEdges direction as the side at other's corner. Pairs not listed here
			// keep collinear false.
			switch (wallCorner)
			{
				case 0:
					switch (otherCorner)
					{
						case 1:
							{
								Vector2 v = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
								vector = other.TopViewEdges[1].SubtractNormalized(other.TopViewEdges[0]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
						case 3:
							{
								Vector2 v = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
								vector = other.TopViewEdges[3].SubtractNormalized(other.TopViewEdges[2]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
					}
					break;
				case 1:
					switch (otherCorner)
					{
						case 0:
							{
								Vector2 v = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
								vector = other.TopViewEdges[1].SubtractNormalized(other.TopViewEdges[0]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
						case 2:
							{
								Vector2 v = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
								vector = other.TopViewEdges[3].SubtractNormalized(other.TopViewEdges[2]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
					}
					break;
				case 2:
					switch (otherCorner)
					{
						case 1:
							{
								Vector2 v = wall.TopViewEdges[2].SubtractNormalized(wall.TopViewEdges[3]);
								vector = other.TopViewEdges[0].SubtractNormalized(other.TopViewEdges[1]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
						case 3:
							{
								Vector2 v = wall.TopViewEdges[2].SubtractNormalized(wall.TopViewEdges[3]);
								vector = other.TopViewEdges[2].SubtractNormalized(other.TopViewEdges[3]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
					}
					break;
				case 3:
					switch (otherCorner)
					{
						case 0:
							{
								Vector2 v = wall.TopViewEdges[3].SubtractNormalized(wall.TopViewEdges[2]);
								vector = other.TopViewEdges[1].SubtractNormalized(other.TopViewEdges[0]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
						case 2:
							{
								Vector2 v = wall.TopViewEdges[3].SubtractNormalized(wall.TopViewEdges[2]);
								vector = other.TopViewEdges[3].SubtractNormalized(other.TopViewEdges[2]);
								if (v.NearEqual(vector))
								{
									collinear = true;
								}
								break;
							}
					}
					break;
			}
			return true;
		}

		/// <summary>
		/// Picks which two walls of a junction are joined first and leaves collinear set for that
		/// pair. Four rounds each scan all pairs in list order and stop at the first touching pair
		/// that qualifies. If no round matches, the indices stay 0 and 1.
		/// </summary>
		private static void ChoosePair(BaseObjectCollList walls, ref int first, ref int second, ref bool collinear)
		{
			first = 0;
			second = 1;
			collinear = false;
			int num = -1;
			int num2 = -1;
			for (int i = 0; i < walls.Count - 1; i++)
			{
				BaseWall baseWall = (BaseWall)walls[i];
				for (int j = i + 1; j < walls.Count; j++)
				{
					BaseWall baseWall2 = (BaseWall)walls[j];
					// Round 1 takes collinear pairs whose touching ends have the same type. A
					// corner of 0 or 3 means that wall touches with its beginning.
					if (FindTouchingCorners(baseWall, baseWall2, ref num, ref num2, ref collinear) && collinear)
					{
						bool flag = num == 0 || 3 == num;
						BuildingWallType buildingWallType = GetWallType(baseWall, flag);
						flag = num2 == 0 || 3 == num2;
						BuildingWallType buildingWallType2 = GetWallType(baseWall2, flag);
						if (buildingWallType == buildingWallType2)
						{
							first = i;
							second = j;
							return;
						}
					}
				}
			}
			// Round 2 takes non-collinear pairs whose touching ends have the same type.
			for (int i = 0; i < walls.Count - 1; i++)
			{
				BaseWall baseWall3 = (BaseWall)walls[i];
				for (int j = i + 1; j < walls.Count; j++)
				{
					BaseWall baseWall4 = (BaseWall)walls[j];
					if (FindTouchingCorners(baseWall3, baseWall4, ref num, ref num2, ref collinear) && !collinear)
					{
						bool flag = num == 0 || 3 == num;
						BuildingWallType buildingWallType = GetWallType(baseWall3, flag);
						flag = (num2 == 0 || 3 == num2);
						BuildingWallType buildingWallType2 = GetWallType(baseWall4, flag);
						if (buildingWallType == buildingWallType2)
						{
							first = i;
							second = j;
							return;
						}
					}
				}
			}
			// Rounds 3 and 4 repeat the first two rounds but accept a CompleteOuter end against a
			// PartialOuter end.
			for (int i = 0; i < walls.Count - 1; i++)
			{
				BaseWall baseWall5 = (BaseWall)walls[i];
				for (int j = i + 1; j < walls.Count; j++)
				{
					BaseWall baseWall6 = (BaseWall)walls[j];
					if (FindTouchingCorners(baseWall5, baseWall6, ref num, ref num2, ref collinear) && collinear)
					{
						bool flag = num == 0 || 3 == num;
						BuildingWallType buildingWallType = GetWallType(baseWall5, flag);
						flag = (num2 == 0 || 3 == num2);
						BuildingWallType buildingWallType2 = GetWallType(baseWall6, flag);
						if (buildingWallType == BuildingWallType.CompleteOuter && buildingWallType2 == BuildingWallType.PartialOuter || buildingWallType == BuildingWallType.PartialOuter && buildingWallType2 == BuildingWallType.CompleteOuter)
						{
							first = i;
							second = j;
							return;
						}
					}
				}
			}
			for (int i = 0; i < walls.Count - 1; i++)
			{
				BaseWall baseWall3 = (BaseWall)walls[i];
				for (int j = i + 1; j < walls.Count; j++)
				{
					BaseWall baseWall4 = (BaseWall)walls[j];
					if (FindTouchingCorners(baseWall3, baseWall4, ref num, ref num2, ref collinear) && !collinear)
					{
						bool flag = num == 0 || 3 == num;
						BuildingWallType buildingWallType = GetWallType(baseWall3, flag);
						flag = (num2 == 0 || 3 == num2);
						BuildingWallType buildingWallType2 = GetWallType(baseWall4, flag);
						if (buildingWallType == BuildingWallType.CompleteOuter && buildingWallType2 == BuildingWallType.PartialOuter || buildingWallType == BuildingWallType.PartialOuter && buildingWallType2 == BuildingWallType.CompleteOuter)
						{
							first = i;
							second = j;
							return;
						}
					}
				}
			}
			// When no round matched, collinear is recomputed for pair 0 and 1 so that JoinPair
			// receives a value belonging to that pair.
			FindTouchingCorners((BaseWall)walls[first], (BaseWall)walls[second], ref num, ref num2, ref collinear);
		}

		/// <summary>
		/// Handles other meeting wall partway along a side. Corners of other are checked in order 0
		/// to 3, and the first one found on wall's side 0–1 or side 2–3 selects that side.
		/// </summary>
		private static bool TrimAgainstWall(BaseWall wall, BaseWall other)
		{
			int num = -1;
			int num2 = -1;
			for (int i = 0; i < 4; i++)
			{
				if (other.TopViewEdgesIntersected[i].OnLineSegment(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]))
				{
					num = i;
					num2 = 0;
					break;
				}
				if (other.TopViewEdgesIntersected[i].OnLineSegment(wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]))
				{
					num = i;
					num2 = 2;
					break;
				}
			}
			if (-1 == num)
			{
				return false;
			}
			Intersection2.LineIntersectionResult lineIntersectionResult;
			// The partner of the touching corner, at the same end but on the other long side,
			// moves to where that side's line crosses wall's side. Corner 0 moves 3, 1 moves 2, 2
			// moves 1 and 3 moves 0. The result is true once a touching corner was found, whether
			// or not the lines crossed.
			switch (num)
			{
				case 0:
					lineIntersectionResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num2], wall.TopViewEdgesIntersected[num2 + 1], other.TopViewEdgesIntersected[2], other.TopViewEdgesIntersected[3]);
					if (lineIntersectionResult.Hit)
					{
						// An outline with fewer than four points gets the crossing appended
						// instead of an overwrite at index 3.
						if (other.InnerPoly.PointCount < 4)
						{
							other.InnerPoly.Points.Add(lineIntersectionResult.IntersectionPoint);
						}
						else
						{
							other.InnerPoly.Points[3].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
						}
					}
					break;
				case 1:
					lineIntersectionResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num2], wall.TopViewEdgesIntersected[num2 + 1], other.TopViewEdgesIntersected[2], other.TopViewEdgesIntersected[3]);
					if (lineIntersectionResult.Hit)
					{
						other.InnerPoly.Points[2].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
					}
					break;
				case 2:
					lineIntersectionResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num2], wall.TopViewEdgesIntersected[num2 + 1], other.TopViewEdgesIntersected[0], other.TopViewEdgesIntersected[1]);
					if (lineIntersectionResult.Hit)
					{
						other.InnerPoly.Points[1].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
					}
					break;
				case 3:
					lineIntersectionResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num2], wall.TopViewEdgesIntersected[num2 + 1], other.TopViewEdgesIntersected[0], other.TopViewEdgesIntersected[1]);
					if (lineIntersectionResult.Hit)
					{
						other.InnerPoly.Points[0].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
					}
					break;
			}
			return true;
		}

		/// <summary>
		/// Joins the pair that ChoosePair picked. The collinear path always returns true. The other
		/// path returns true only when a shared corner point was found.
		/// </summary>
		private static bool JoinPair(BaseWall wall, BaseWall other, bool collinear)
		{
			int num = -1;
			int num2 = -1;
			if (collinear)
			{
				bool flag = false;
				Line2 line = new Line2(wall.CenterLine);
				Line2 line2 = new Line2(other.CenterLine);
				// Uses the same four chain layouts as FindTouchingCorners. For each layout that
				// applies, wall's two corners at the joint take other's two corners at its joint
				// end; in the first layout, corners 0 and 3 become other's 3 and 0.
				if (line.p1.OnLineSegment(line.p2, line2.p2) && line2.p1.OnLineSegment(line.p2, line2.p2))
				{
					wall.InnerPoly.Points[0].CopyValuesFrom(other.TopViewEdgesIntersected[3]);
					wall.InnerPoly.Points[3].CopyValuesFrom(other.TopViewEdgesIntersected[0]);
					flag = true;
				}
				if (line.p1.OnLineSegment(line.p2, line2.p1))
				{
					if (line2.p2.OnLineSegment(line.p2, line2.p1))
					{
						wall.InnerPoly.Points[0].CopyValuesFrom(other.TopViewEdgesIntersected[1]);
						wall.InnerPoly.Points[3].CopyValuesFrom(other.TopViewEdgesIntersected[2]);
						flag = true;
					}
				}
				if (line.p2.OnLineSegment(line.p1, line2.p2))
				{
					if (line2.p1.OnLineSegment(line.p1, line2.p2))
					{
						wall.InnerPoly.Points[1].CopyValuesFrom(other.TopViewEdgesIntersected[0]);
						wall.InnerPoly.Points[2].CopyValuesFrom(other.TopViewEdgesIntersected[3]);
						flag = true;
					}
				}
				if (line.p2.OnLineSegment(line.p1, line2.p1))
				{
					if (line2.p2.OnLineSegment(line.p1, line2.p1))
					{
						wall.InnerPoly.Points[1].CopyValuesFrom(other.TopViewEdgesIntersected[2]);
						wall.InnerPoly.Points[2].CopyValuesFrom(other.TopViewEdgesIntersected[1]);
						flag = true;
					}
				}
				// When no chain layout applied, the touching corners are used instead. Each wall's
				// neighbouring corner at the joint is rebuilt as the touching corner offset by the
				// wall's Thickness along Perpendiculared of its side direction. Example: wall
				// corner 0 touching other corner 1 sets wall corner 3 from corner 0 and other
				// corner 2 from other's corner 1.
				if (!flag)
				{
					Vector2 vector = null;
					Vector2 vector2 = null;
					bool flag2 = false;
					if (FindTouchingCorners(wall, other, ref num, ref num2, ref flag2))
					{
						switch (num)
						{
							case 0:
								switch (num2)
								{
									case 1:
										vector = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
										vector2 = other.TopViewEdges[1].SubtractNormalized(other.TopViewEdges[0]);
										wall.InnerPoly.Points[3] = wall.InnerPoly.Points[0].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[2] = other.InnerPoly.Points[1].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
									case 3:
										vector = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
										vector2 = other.TopViewEdges[3].SubtractNormalized(other.TopViewEdges[2]);
										wall.InnerPoly.Points[3] = wall.InnerPoly.Points[0].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[0] = other.InnerPoly.Points[3].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
								}
								break;
							case 1:
								switch (num2)
								{
									case 0:
										vector = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
										vector2 = other.TopViewEdges[1].SubtractNormalized(other.TopViewEdges[0]);
										wall.InnerPoly.Points[2] = wall.InnerPoly.Points[1].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[3] = other.InnerPoly.Points[0].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
									case 2:
										vector = wall.TopViewEdges[1].SubtractNormalized(wall.TopViewEdges[0]);
										vector2 = other.TopViewEdges[3].SubtractNormalized(other.TopViewEdges[2]);
										wall.InnerPoly.Points[2] = wall.InnerPoly.Points[1].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[1] = other.InnerPoly.Points[2].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
								}
								break;
							case 2:
								switch (num2)
								{
									case 1:
										vector = wall.TopViewEdges[3].SubtractNormalized(wall.TopViewEdges[2]);
										vector2 = other.TopViewEdges[1].SubtractNormalized(other.TopViewEdges[0]);
										wall.InnerPoly.Points[1] = wall.InnerPoly.Points[2].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[2] = other.InnerPoly.Points[1].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
									case 3:
										vector = wall.TopViewEdges[3].SubtractNormalized(wall.TopViewEdges[2]);
										vector2 = other.TopViewEdges[3].SubtractNormalized(other.TopViewEdges[2]);
										wall.InnerPoly.Points[1] = wall.InnerPoly.Points[2].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[0] = other.InnerPoly.Points[3].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
								}
								break;
							case 3:
								switch (num2)
								{
									case 0:
										vector = wall.TopViewEdges[3].SubtractNormalized(wall.TopViewEdges[2]);
										vector2 = other.TopViewEdges[1].SubtractNormalized(other.TopViewEdges[0]);
										wall.InnerPoly.Points[0] = wall.InnerPoly.Points[3].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[3] = other.InnerPoly.Points[0].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
									case 2:
										vector = wall.TopViewEdges[3].SubtractNormalized(wall.TopViewEdges[2]);
										vector2 = other.TopViewEdges[3].SubtractNormalized(other.TopViewEdges[2]);
										wall.InnerPoly.Points[0] = wall.InnerPoly.Points[3].AddedToPoint(wall.Thickness, vector.Perpendiculared());
										other.InnerPoly.Points[1] = other.InnerPoly.Points[2].AddedToPoint(other.Thickness, vector2.Perpendiculared());
										break;
								}
								break;
						}
					}
				}
				return true;
			}
			Vector2 vector3 = null;
			bool flag3 = false;
			if (FindTouchingCorners(wall, other, ref num, ref num2, ref flag3))
			{
				// On the non-collinear path, a pair that FindTouchingCorners reports as collinear
				// returns false with nothing changed.
				if (flag3)
				{
					return false;
				}
				// For each touching corner pair, the lines of the sides that do not hold the
				// touching corners are crossed. The crossing becomes the opposite corner on both
				// walls. Example: wall corner 0 with other corner 1 crosses wall side 2–3 with
				// other side 3–2 and moves wall corner 3 and other corner 2 there.
				switch (num)
				{
					case 0:
						switch (num2)
						{
							case 1:
								vector3 = IntersectEdges(wall, 2, 3, other, 3, 2);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[3].CopyValuesFrom(vector3);
									other.InnerPoly.Points[2].CopyValuesFrom(vector3);
								}
								break;
							case 3:
								vector3 = IntersectEdges(wall, 2, 3, other, 1, 0);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[3].CopyValuesFrom(vector3);
									other.InnerPoly.Points[0].CopyValuesFrom(vector3);
								}
								break;
						}
						break;
					case 1:
						switch (num2)
						{
							case 0:
								vector3 = IntersectEdges(wall, 3, 2, other, 2, 3);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[2].CopyValuesFrom(vector3);
									other.InnerPoly.Points[3].CopyValuesFrom(vector3);
								}
								break;
							case 2:
								vector3 = IntersectEdges(wall, 3, 2, other, 0, 1);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[2].CopyValuesFrom(vector3);
									other.InnerPoly.Points[1].CopyValuesFrom(vector3);
								}
								break;
						}
						break;
					case 2:
						switch (num2)
						{
							case 1:
								vector3 = IntersectEdges(wall, 0, 1, other, 3, 2);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[1].CopyValuesFrom(vector3);
									other.InnerPoly.Points[2].CopyValuesFrom(vector3);
								}
								break;
							case 3:
								vector3 = IntersectEdges(wall, 0, 1, other, 1, 0);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[1].CopyValuesFrom(vector3);
									other.InnerPoly.Points[0].CopyValuesFrom(vector3);
								}
								break;
						}
						break;
					case 3:
						switch (num2)
						{
							case 0:
								vector3 = IntersectEdges(wall, 1, 0, other, 2, 3);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[0].CopyValuesFrom(vector3);
									other.InnerPoly.Points[3].CopyValuesFrom(vector3);
								}
								break;
							case 2:
								vector3 = IntersectEdges(wall, 1, 0, other, 0, 1);
								if (vector3 != null)
								{
									wall.InnerPoly.Points[0].CopyValuesFrom(vector3);
									other.InnerPoly.Points[1].CopyValuesFrom(vector3);
								}
								break;
						}
						break;
				}
			}
			return vector3 != null;
		}

		/// <summary>
		/// Restores the end given by corner, with 0 or 3 meaning the beginning, before the wall is
		/// clipped against the joined pair. Each of the two corners there takes whichever of its
		/// TopViewEdgesIntersected or TopViewEdges position lies farther from the opposite
		/// TopViewEdgesIntersected corner. Example: if corner 0 from TopViewEdgesIntersected is 3.0
		/// from corner 1 and the TopViewEdges one is 2.5, the former is kept.
		/// </summary>
		private static void ResetWallEnds(BaseWall baseWall, int corner)
		{
			if (corner == 0 || corner == 3)
			{
				if (baseWall.TopViewEdgesIntersected[0].GetDistanceTo(baseWall.TopViewEdgesIntersected[1]) > baseWall.TopViewEdges[0].GetDistanceTo(baseWall.TopViewEdgesIntersected[1]))
				{
					baseWall.InnerPoly.Points[0].CopyValuesFrom(baseWall.TopViewEdgesIntersected[0]);
				}
				else
				{
					baseWall.InnerPoly.Points[0].CopyValuesFrom(baseWall.TopViewEdges[0]);
				}
				if (baseWall.TopViewEdgesIntersected[3].GetDistanceTo(baseWall.TopViewEdgesIntersected[2]) > baseWall.TopViewEdges[3].GetDistanceTo(baseWall.TopViewEdgesIntersected[2]))
				{
					baseWall.InnerPoly.Points[baseWall.InnerPoly.PointCount - 1].CopyValuesFrom(baseWall.TopViewEdgesIntersected[3]);
				}
				else
				{
					baseWall.InnerPoly.Points[baseWall.InnerPoly.PointCount - 1].CopyValuesFrom(baseWall.TopViewEdges[3]);
				}
			}
			else
			{
				if (baseWall.TopViewEdgesIntersected[1].GetDistanceTo(baseWall.TopViewEdgesIntersected[0]) > baseWall.TopViewEdges[1].GetDistanceTo(baseWall.TopViewEdgesIntersected[0]))
				{
					baseWall.InnerPoly.Points[1].CopyValuesFrom(baseWall.TopViewEdgesIntersected[1]);
				}
				else
				{
					baseWall.InnerPoly.Points[1].CopyValuesFrom(baseWall.TopViewEdges[1]);
				}
				if (baseWall.TopViewEdgesIntersected[2].GetDistanceTo(baseWall.TopViewEdgesIntersected[3]) > baseWall.TopViewEdges[2].GetDistanceTo(baseWall.TopViewEdgesIntersected[3]))
				{
					baseWall.InnerPoly.Points[2].CopyValuesFrom(baseWall.TopViewEdgesIntersected[2]);
				}
				else
				{
					baseWall.InnerPoly.Points[2].CopyValuesFrom(baseWall.TopViewEdges[2]);
				}
			}
		}

		/// <summary>
		/// Clips every wall of the junction except the joined pair against contour, the outline of
		/// the pair's union. Each wall's InnerPoly is rebuilt from the difference, starting at an
		/// edge that runs in the wall's direction. A difference made of two pieces is stitched into
		/// one outline. Each wall that reaches the rebuild is added to affectedWalls.
		/// </summary>
		private static void ClipRemainingWalls(BaseObjectCollList walls, int first, int second, Poly2 contour, BaseObjectCollList affectedWalls)
		{
			for (int b = 0; b < walls.Count; b++)
			{
				if (b == first || b == second)
				{
					continue;
				}
				BaseWall baseWall = (BaseWall)walls[b];
				int num = -1;
				int num2 = -1;
				bool flag = false;
				// Corners touching the first wall of the pair take precedence. The second wall is
				// checked only when none were found.
				bool flag2 = FindTouchingCorners(baseWall, (BaseWall)walls[first], ref num, ref num2, ref flag);
				if (num >= 0 && num2 >= 0)
				{
					ResetWallEnds(baseWall, num);
				}
				else
				{
					bool flag3 = FindTouchingCorners(baseWall, (BaseWall)walls[second], ref num, ref num2, ref flag);
					if (num >= 0 && num2 >= 0)
					{
						ResetWallEnds(baseWall, num);
					}
				}
				// Wall outline minus the union contour. An empty difference leaves this wall
				// unchanged.
				Poly2Ex poly2Ex = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Difference, new Poly2Ex(baseWall.InnerPoly), new Poly2Ex(contour)));
				if (poly2Ex == null || poly2Ex.ContourCount == 0)
				{
					continue;
				}
				int num3 = -1;
				// Direction from corner 0 to corner 1. The first contour edge running this way
				// marks where the rebuilt outline starts, and without such an edge the wall is
				// left as it was.
				Vector2 v = baseWall.TopViewEdgesIntersected[1].SubtractNormalized(baseWall.TopViewEdgesIntersected[0]);
				int num4 = 0;
				while (num4 < poly2Ex.Contours[0].PointCount)
				{
					int num5 = num4 + 1;
					if (num5 >= poly2Ex.Contours[0].PointCount)
					{
						num5 = 0;
					}
					if (poly2Ex.Contours[0].Points[num5].SubtractNormalized(poly2Ex.Contours[0].Points[num4]).NearEqual(v))
					{
						num3 = num4;
						break;
					}
					num4++;
				}
				if (num3 < 0)
				{
					continue;
				}
				// The old first point is kept as an anchor; in the two-piece case the stitched
				// outline is rotated to start at it.
				Vector2 vector = baseWall.InnerPoly.Points[0];
				baseWall.InnerPoly.Points.Clear();
				Poly2 poly = new Poly2();
				// Two pieces: the first edge of piece 0 that is parallel to the wall gives indices
				// num6 and num7. Those indices, plus the two points after num7 in each piece, are
				// taken from both pieces, eight points in all. RemoveUnnecessaryPoints then thins
				// them. This assumes both pieces are indexed alike.
				if (poly2Ex.ContourCount == 2)
				{
					Vector2 vector2 = new Vector2(baseWall.Direction);
					int num6 = 0;
					int num7 = 1;
					for (int i = 0; i < poly2Ex.Contours[0].PointCount - 1; i++)
					{
						Vector2 vector3 = poly2Ex.Contours[0].Points[i + 1].SubtractNormalized(poly2Ex.Contours[0].Points[i]);
						if (vector3.NearEqual(vector2) || vector3.NearEqual(vector2.Inverted()))
						{
							num6 = i;
							num7 = i + 1;
							break;
						}
					}
					poly.Points.Add(poly2Ex.Contours[0].Points[num6]);
					poly.Points.Add(poly2Ex.Contours[0].Points[num7]);
					poly.Points.Add(poly2Ex.Contours[1].Points[num6]);
					poly.Points.Add(poly2Ex.Contours[1].Points[num7]);
					int num8 = num7 + 1;
					if (num8 >= poly2Ex.Contours[1].PointCount)
					{
						num8 = 0;
					}
					int num9 = num8 + 1;
					if (num9 >= poly2Ex.Contours[1].PointCount)
					{
						num9 = 0;
					}
					poly.Points.Add(poly2Ex.Contours[1].Points[num8]);
					poly.Points.Add(poly2Ex.Contours[1].Points[num9]);
					num6 = num7 + 1;
					if (num6 >= poly2Ex.Contours[0].PointCount)
					{
						num6 = 0;
					}
					num7 = num6 + 1;
					if (num7 >= poly2Ex.Contours[0].PointCount)
					{
						num7 = 0;
					}
					poly.Points.Add(poly2Ex.Contours[0].Points[num6]);
					poly.Points.Add(poly2Ex.Contours[0].Points[num7]);
					poly.RemoveUnnecessaryPoints();
					int num10 = 0;
					for (int i = 0; i < poly.PointCount; i++)
					{
						if (poly.Points[i].NearEqual(vector))
						{
							num10 = i;
							break;
						}
					}
					for (int i = 0; i < poly.PointCount; i++)
					{
						baseWall.InnerPoly.Points.Add(poly.Points[num10]);
						num10++;
						if (num10 >= poly.PointCount)
						{
							num10 = 0;
						}
					}
				}
				else
				{
					// Single piece: its points are copied from num3 onward with wrap-around, so
					// the wall-direction edge comes first.
					int i = num3;
					for (int j = 0; j < poly2Ex.Contours[0].PointCount; j++)
					{
						baseWall.InnerPoly.Points.Add(poly2Ex.Contours[0].Points[i]);
						i++;
						if (i >= poly2Ex.Contours[0].PointCount)
						{
							i = 0;
						}
					}
				}
				// Only walls that reached the rebuild are reported.
				AddUnique(baseWall, affectedWalls);
			}
		}

		/// <summary>
		/// Handles every wall meeting wall at its beginning, once. It collects the walls recorded
		/// there and marks each end involved as handled. With a single neighbour no geometry
		/// changes. Otherwise, if no neighbour is met mid-side, the best pair is joined. If wall's
		/// beginning lies on a neighbour's side, wall is trimmed against that neighbour. Either
		/// way, the pair's union is then clipped out of the remaining walls.
		/// </summary>
		private static void IntersectBeginning(BaseWall wall, BaseObjectCollList affectedWalls, BFoil foil)
		{
			if (wall.intersectionHandledBeginning)
			{
				return;
			}
			int num = -1;
			bool flag = false;
			BaseObjectCollList bWallColl = new BaseObjectCollList();
			foreach (IntersectionWall iw in wall.intersectedWalls)
			{
				if (iw.Location != IntersectionLocation.Beginning)
				{
					continue;
				}
				// Neighbours are resolved by GUID through the wall's document.
				BaseWall baseWall = wall.Document.FindBaseObjectByGuid(iw.WallGuid) as BaseWall;
				AddUnique(baseWall, bWallColl);
				IntersectionLocation intersectionLocation = GetIntersectionLocation(baseWall, wall);
				if (IntersectionLocation.Between == intersectionLocation)
				{
					flag = true;
					num = bWallColl.IndexOf(baseWall);
				}
				// Marks the neighbour's end that touches wall. Any location other than Beginning
				// marks its end flag.
				SetHandled(baseWall, IntersectionLocation.Beginning == intersectionLocation, true);
				// Walls that this neighbour records at the same location where it meets wall are
				// pulled into the junction too, so all walls around one spot are handled together.
				foreach (IntersectionWall iw2 in baseWall.intersectedWalls)
				{
					if (iw2.WallGuid == wall.ObjectGuid)
					{
						continue;
					}
					if (iw2.Location != intersectionLocation)
					{
						continue;
					}
					BaseWall baseWall2 = wall.Document.FindBaseObjectByGuid(iw2.WallGuid) as BaseWall;
					IntersectionLocation intersectionLocation2 = GetIntersectionLocation(baseWall2, baseWall);
					SetHandled(baseWall2, IntersectionLocation.Beginning == intersectionLocation2, true);
					AddUnique(baseWall2, bWallColl);
				}
			}
			// The beginning is marked handled before any geometry changes, so a failed join is not
			// retried in this pass.
			SetHandled(wall, true, true);
			if (bWallColl.Count == 0)
			{
				return;
			}
			// With a single neighbour only its flag is set, and no outline changes.
			if (bWallColl.Count == 1)
			{
				IntersectionLocation intersectionLocation = GetIntersectionLocation((BaseWall)bWallColl[0], wall);
				SetHandled((BaseWall)bWallColl[0], IntersectionLocation.Beginning == intersectionLocation, true);
				return;
			}
			// wall goes to index 0. The mid-side path trims bWallColl[0] and so relies on this.
			bWallColl.Insert(0, wall);
			if (!flag)
			{
				int num2 = 0;
				int num3 = 1;
				bool flag2 = false;
				ChoosePair(bWallColl, ref num2, ref num3, ref flag2);
				// If the join fails, nothing is added to affectedWalls and the other walls keep
				// their outlines, but the handled flags stay set.
				if (!JoinPair((BaseWall)bWallColl[num2], (BaseWall)bWallColl[num3], flag2))
				{
					return;
				}
				AddUnique((BaseWall)bWallColl[num2], affectedWalls);
				AddUnique((BaseWall)bWallColl[num3], affectedWalls);
				// Union of the joined pair. Its first contour is the shape clipped out of every
				// other wall at this junction.
				Poly2Ex poly2Ex = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, new Poly2Ex(((BaseWall)bWallColl[num2]).InnerPoly), new Poly2Ex(((BaseWall)bWallColl[num3]).InnerPoly)));
				if (poly2Ex == null || poly2Ex.ContourCount == 0)
				{
					return;
				}
				ClipRemainingWalls(bWallColl, num2, num3, poly2Ex.Contours[0], affectedWalls);
				return;
			}
			if (bWallColl.Count <= 2)
			{
				return;
			}
			// num was recorded before wall was inserted at index 0, so it shifts by one.
			num++;
			if (!TrimAgainstWall((BaseWall)bWallColl[num], (BaseWall)bWallColl[0]))
			{
				return;
			}
			AddUnique((BaseWall)bWallColl[0], affectedWalls);
			AddUnique((BaseWall)bWallColl[num], affectedWalls);
			Poly2Ex poly2Ex3 = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, new Poly2Ex(((BaseWall)bWallColl[0]).InnerPoly), new Poly2Ex(((BaseWall)bWallColl[num]).InnerPoly)));
			if (poly2Ex3 == null || poly2Ex3.ContourCount == 0)
			{
				return;
			}
			ClipRemainingWalls(bWallColl, 0, num, poly2Ex3.Contours[0], affectedWalls);
		}

		/// <summary>
		/// Mirror of IntersectBeginning for the walls recorded at wall's end. It filters on End and
		/// marks wall's end flag instead; the pair selection, join and clipping are the same.
		/// </summary>
		private static void IntersectEnd(BaseWall wall, BaseObjectCollList affectedWalls, BFoil foil)
		{
			if (wall.intersectionHandledEnd)
			{
				return;
			}
			int num = -1;
			bool flag = false;
			BaseObjectCollList bWallColl = new BaseObjectCollList();
			foreach (IntersectionWall iw in wall.intersectedWalls)
			{
				if (iw.Location != IntersectionLocation.End)
				{
					continue;
				}
				BaseWall baseWall = wall.Document.FindBaseObjectByGuid(iw.WallGuid) as BaseWall;
				AddUnique(baseWall, bWallColl);
				IntersectionLocation intersectionLocation = GetIntersectionLocation(baseWall, wall);
				if (IntersectionLocation.Between == intersectionLocation)
				{
					flag = true;
					num = bWallColl.IndexOf(baseWall);
				}
				SetHandled(baseWall, IntersectionLocation.Beginning == intersectionLocation, true);
				foreach (IntersectionWall iw2 in baseWall.intersectedWalls)
				{
					if (iw2.WallGuid != wall.ObjectGuid)
					{
						if (iw2.Location == intersectionLocation)
						{
							BaseWall baseWall2 = wall.Document.FindBaseObjectByGuid(iw2.WallGuid) as BaseWall;
							IntersectionLocation intersectionLocation2 = GetIntersectionLocation(baseWall2, baseWall);
							SetHandled(baseWall2, IntersectionLocation.Beginning == intersectionLocation2, true);
							AddUnique(baseWall2, bWallColl);
						}
					}
				}
			}
			SetHandled(wall, false, true);
			if (bWallColl.Count == 0)
			{
				return;
			}
			if (bWallColl.Count == 1)
			{
				IntersectionLocation intersectionLocation = GetIntersectionLocation((BaseWall)bWallColl[0], wall);
				SetHandled((BaseWall)bWallColl[0], IntersectionLocation.Beginning == intersectionLocation, true);
				return;
			}
			bWallColl.Insert(0, wall);
			if (bWallColl.Count >= 3)
			{
				ScanJunction(bWallColl);
			}
			if (!flag)
			{
				int num2 = 0;
				int num3 = 1;
				bool flag2 = false;
				ChoosePair(bWallColl, ref num2, ref num3, ref flag2);
				if (!JoinPair((BaseWall)bWallColl[num2], (BaseWall)bWallColl[num3], flag2))
				{
					return;
				}
				AddUnique((BaseWall)bWallColl[num2], affectedWalls);
				AddUnique((BaseWall)bWallColl[num3], affectedWalls);
				Poly2Ex poly2Ex = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, new Poly2Ex(((BaseWall)bWallColl[num2]).InnerPoly), new Poly2Ex(((BaseWall)bWallColl[num3]).InnerPoly)));
				if (poly2Ex == null || poly2Ex.ContourCount == 0)
				{
					return;
				}
				ClipRemainingWalls(bWallColl, num2, num3, poly2Ex.Contours[0], affectedWalls);
				return;
			}
			if (bWallColl.Count <= 2)
			{
				return;
			}
			num++;
			if (!TrimAgainstWall((BaseWall)bWallColl[num], (BaseWall)bWallColl[0]))
			{
				return;
			}
			AddUnique((BaseWall)bWallColl[0], affectedWalls);
			AddUnique((BaseWall)bWallColl[num], affectedWalls);
			Poly2Ex poly2Ex3 = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, new Poly2Ex(((BaseWall)bWallColl[0]).InnerPoly), new Poly2Ex(((BaseWall)bWallColl[num]).InnerPoly)));
			if (poly2Ex3 == null || poly2Ex3.ContourCount == 0)
			{
				return;
			}
			ClipRemainingWalls(bWallColl, 0, num, poly2Ex3.Contours[0], affectedWalls);
		}

		/// <summary>
		/// Runs the beginning junction and then the end junction for a wall that is not yet fully
		/// handled. Each step checks its own end flag, so an end already handled through a
		/// neighbour is skipped.
		/// </summary>
		private static void IntersectWall(BaseWall wall, BaseObjectCollList affectedWalls, BFoil foil)
		{
			if (wall.intersectionHandled)
			{
				return;
			}
			IntersectBeginning(wall, affectedWalls, foil);
			IntersectEnd(wall, affectedWalls, foil);
		}

		/// <summary>
		/// Sets the shared corners where wall's end at location meets other's end at otherLocation.
		/// Per location, the index variables choose the two pairs of side lines to cross and the
		/// corners that take each crossing. Walls running in the same or opposite direction within
		/// Tolerance whose corners touch are butted instead of crossed. The handled flags are set
		/// only when a join was made.
		/// </summary>
		private static void JoinCorners(BaseWall wall, BaseWall other, Vector2 point, IntersectionLocation location, IntersectionLocation otherLocation)
		{
			int num = -1;
			int num2 = -1;
			int num3 = -1;
			int num4 = -1;
			int num5 = -1;
			int num6 = -1;
			int num7 = -1;
			int num8 = -1;
			if (IntersectionLocation.Beginning == location)
			{
				num5 = 0;
				num = 0;
				num7 = 3;
				num3 = 2;
			}
			if (IntersectionLocation.End == location)
			{
				num5 = 2;
				num = 2;
				num7 = 1;
				num3 = 0;
			}
			if (IntersectionLocation.Beginning == otherLocation)
			{
				num6 = 3;
				num2 = 2;
				num8 = 0;
				num4 = 0;
			}
			if (IntersectionLocation.End == otherLocation)
			{
				num6 = 1;
				num2 = 0;
				num8 = 2;
				num4 = 2;
			}
			// Only Beginning and End choose corners. Between or None leaves the indices at -1 and
			// returns without changes.
			if (num5 < 0 || num6 < 0 || num < 0 || num2 < 0)
			{
				return;
			}
			// Also returns when an outline is too short for the chosen corner indices.
			if (num5 >= wall.InnerPoly.PointCount || num7 >= wall.InnerPoly.PointCount)
			{
				return;
			}
			if (num6 >= other.InnerPoly.PointCount || num8 >= other.InnerPoly.PointCount)
			{
				return;
			}
			// Same direction, with wall's end against other's beginning: if side-0 corners 1 and 0
			// touch, wall's corner 1 takes other's corner 0. Wall's corner 2 is then rebuilt one
			// Thickness along Perpendiculared. Other's corner 3 follows only when both thicknesses
			// are nearly equal. If no corners touch, the general crossing below is used.
			if (wall.Direction.NearEqual(other.Direction, Tolerance))
			{
				if (IntersectionLocation.End == location && IntersectionLocation.Beginning == otherLocation)
				{
					if (wall.TopViewEdgesIntersected[1].NearEqual(other.TopViewEdgesIntersected[0]))
					{
						Vector2 v = new Vector2(wall.Direction).Perpendiculared();
						wall.InnerPoly.Points[1].CopyValuesFrom(other.InnerPoly.Points[0]);
						wall.InnerPoly.Points[2].CopyValuesFrom(wall.InnerPoly.Points[1].AddedToPoint(wall.Thickness, v));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[3].CopyValuesFrom(wall.InnerPoly.Points[2]);
						}
						wall.intersectionHandledEnd = true;
						other.intersectionHandledBeginning = true;
						return;
					}
					// Same continuation but touching on the side-2 corners: wall's corner 2 takes
					// other's corner 3, and corner 1 is rebuilt along PerpendicularedRight.
					if (wall.TopViewEdgesIntersected[2].NearEqual(other.TopViewEdgesIntersected[3]))
					{
						Vector2 v2 = new Vector2(wall.Direction).PerpendicularedRight();
						wall.InnerPoly.Points[2].CopyValuesFrom(other.InnerPoly.Points[3]);
						wall.InnerPoly.Points[1].CopyValuesFrom(wall.InnerPoly.Points[2].AddedToPoint(wall.Thickness, v2));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[0].CopyValuesFrom(wall.InnerPoly.Points[1]);
						}
						wall.intersectionHandledEnd = true;
						other.intersectionHandledBeginning = true;
						return;
					}
				}
				// Mirror for wall's beginning against other's end: wall's corners 0 and 3 are set
				// from other's corner 1 or 2.
				if (IntersectionLocation.Beginning == location && IntersectionLocation.End == otherLocation)
				{
					if (wall.TopViewEdgesIntersected[0].NearEqual(other.TopViewEdgesIntersected[1]))
					{
						Vector2 v3 = new Vector2(wall.Direction).Perpendiculared();
						wall.InnerPoly.Points[0].CopyValuesFrom(other.InnerPoly.Points[1]);
						wall.InnerPoly.Points[3].CopyValuesFrom(wall.InnerPoly.Points[0].AddedToPoint(wall.Thickness, v3));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[2].CopyValuesFrom(wall.InnerPoly.Points[3]);
						}
						wall.intersectionHandledBeginning = true;
						other.intersectionHandledEnd = true;
						return;
					}
					if (wall.TopViewEdgesIntersected[3].NearEqual(other.TopViewEdgesIntersected[2]))
					{
						Vector2 v4 = new Vector2(wall.Direction).PerpendicularedRight();
						wall.InnerPoly.Points[3].CopyValuesFrom(other.InnerPoly.Points[2]);
						wall.InnerPoly.Points[0].CopyValuesFrom(wall.InnerPoly.Points[3].AddedToPoint(wall.Thickness, v4));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[1].CopyValuesFrom(wall.InnerPoly.Points[0]);
						}
						wall.intersectionHandledBeginning = true;
						other.intersectionHandledEnd = true;
						return;
					}
				}
			}
			// Opposite directions with both beginnings meeting. A match is either both corners
			// lying between the outer corners on one line, or wall's corner 0 equal to other's
			// corner 3. Wall's corner 0 then takes other's corner 3, and corner 3 is rebuilt one
			// Thickness across.
			if (wall.Direction.NearEqual(other.Direction.Inverted(), Tolerance))
			{
				if (IntersectionLocation.Beginning == location && IntersectionLocation.Beginning == otherLocation)
				{
					bool flag = false;
					if (other.TopViewEdgesIntersected[3].OnLineSegment(other.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[1]))
					{
						if (wall.TopViewEdgesIntersected[0].OnLineSegment(other.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[1]))
						{
							flag = true;
						}
					}
					if (flag || wall.TopViewEdgesIntersected[0].NearEqual(other.TopViewEdgesIntersected[3]))
					{
						Vector2 v5 = new Vector2(wall.Direction).Perpendiculared();
						wall.InnerPoly.Points[0].CopyValuesFrom(other.InnerPoly.Points[3]);
						wall.InnerPoly.Points[3].CopyValuesFrom(wall.InnerPoly.Points[0].AddedToPoint(wall.Thickness, v5));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[0].CopyValuesFrom(wall.InnerPoly.Points[3]);
						}
						wall.intersectionHandledBeginning = true;
						other.intersectionHandledBeginning = true;
						return;
					}
					flag = false;
					if (wall.TopViewEdgesIntersected[3].OnLineSegment(wall.TopViewEdgesIntersected[2], other.TopViewEdgesIntersected[1]))
					{
						if (other.TopViewEdgesIntersected[0].OnLineSegment(wall.TopViewEdgesIntersected[2], other.TopViewEdgesIntersected[1]))
						{
							flag = true;
						}
					}
					// Second variant: wall's corner 3 and other's corner 0 lie between wall's
					// corner 2 and other's corner 1, or the two corners coincide. Wall's corner 3
					// then takes other's corner 0, and corner 0 is rebuilt along
					// PerpendicularedRight.
					if (flag || wall.TopViewEdgesIntersected[3].NearEqual(other.TopViewEdgesIntersected[0]))
					{
						Vector2 v6 = new Vector2(wall.Direction).PerpendicularedRight();
						wall.InnerPoly.Points[3].CopyValuesFrom(other.InnerPoly.Points[0]);
						wall.InnerPoly.Points[0].CopyValuesFrom(wall.InnerPoly.Points[3].AddedToPoint(wall.Thickness, v6));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[3].CopyValuesFrom(wall.InnerPoly.Points[0]);
						}
						wall.intersectionHandledBeginning = true;
						other.intersectionHandledBeginning = true;
						return;
					}
				}
				// Ends meeting in opposite directions mirror the beginning case using corners 1
				// and 2.
				if (IntersectionLocation.End == location && IntersectionLocation.End == otherLocation)
				{
					bool flag2 = false;
					if (wall.TopViewEdgesIntersected[1].OnLineSegment(wall.TopViewEdgesIntersected[0], other.TopViewEdgesIntersected[3]))
					{
						if (other.TopViewEdgesIntersected[2].OnLineSegment(wall.TopViewEdgesIntersected[0], other.TopViewEdgesIntersected[3]))
						{
							flag2 = true;
						}
					}
					if (flag2 || wall.TopViewEdgesIntersected[1].NearEqual(other.TopViewEdgesIntersected[2]))
					{
						Vector2 v7 = new Vector2(wall.Direction).Perpendiculared();
						wall.InnerPoly.Points[1].CopyValuesFrom(other.InnerPoly.Points[2]);
						wall.InnerPoly.Points[2].CopyValuesFrom(wall.InnerPoly.Points[1].AddedToPoint(wall.Thickness, v7));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[1].CopyValuesFrom(wall.InnerPoly.Points[2]);
						}
						wall.intersectionHandledEnd = true;
						other.intersectionHandledEnd = true;
						return;
					}
					flag2 = false;
					if (other.TopViewEdgesIntersected[1].OnLineSegment(other.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3]))
					{
						if (wall.TopViewEdgesIntersected[2].OnLineSegment(other.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[3]))
						{
							flag2 = true;
						}
					}
					if (flag2 || wall.TopViewEdgesIntersected[2].NearEqual(other.TopViewEdgesIntersected[1]))
					{
						Vector2 v8 = new Vector2(wall.Direction).PerpendicularedRight();
						wall.InnerPoly.Points[2].CopyValuesFrom(other.InnerPoly.Points[1]);
						wall.InnerPoly.Points[1].CopyValuesFrom(wall.InnerPoly.Points[2].AddedToPoint(wall.Thickness, v8));
						if (Util.NearEqual(wall.Thickness, other.Thickness))
						{
							other.InnerPoly.Points[2].CopyValuesFrom(wall.InnerPoly.Points[1]);
						}
						wall.intersectionHandledEnd = true;
						other.intersectionHandledEnd = true;
						return;
					}
				}
			}
			// General case: the first pair of side lines is crossed. If that crossing is usable (a
			// hit whose type is neither NoIntersection nor DoesNotSegment1), the second pair is
			// crossed as well. Otherwise the order is swapped. Both crossings must succeed for the
			// join to count, but one pair of corners may already have moved when the second fails.
			bool flag3 = false;
			Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num], wall.TopViewEdgesIntersected[num + 1], other.TopViewEdgesIntersected[num2], other.TopViewEdgesIntersected[num2 + 1]);
			if (lineIntersectionResult.Hit && Intersection2.LineIntersectionType.NoIntersection != lineIntersectionResult.Type && Intersection2.LineIntersectionType.DoesNotSegment1 != lineIntersectionResult.Type)
			{
				wall.InnerPoly.Points[num5].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
				other.InnerPoly.Points[num6].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
				Intersection2.LineIntersectionResult lineIntersectionResult2 = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num3], wall.TopViewEdgesIntersected[num3 + 1], other.TopViewEdgesIntersected[num4], other.TopViewEdgesIntersected[num4 + 1]);
				if (lineIntersectionResult2.Hit)
				{
					wall.InnerPoly.Points[num7].CopyValuesFrom(lineIntersectionResult2.IntersectionPoint);
					other.InnerPoly.Points[num8].CopyValuesFrom(lineIntersectionResult2.IntersectionPoint);
					flag3 = true;
				}
			}
			else
			{
				lineIntersectionResult = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num3], wall.TopViewEdgesIntersected[num3 + 1], other.TopViewEdgesIntersected[num4], other.TopViewEdgesIntersected[num4 + 1]);
				if (lineIntersectionResult.Hit && Intersection2.LineIntersectionType.NoIntersection != lineIntersectionResult.Type && Intersection2.LineIntersectionType.DoesNotSegment1 != lineIntersectionResult.Type)
				{
					wall.InnerPoly.Points[num7].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
					other.InnerPoly.Points[num8].CopyValuesFrom(lineIntersectionResult.IntersectionPoint);
					Intersection2.LineIntersectionResult lineIntersectionResult4 = Intersection2.IntersectionTwoLines(wall.TopViewEdgesIntersected[num], wall.TopViewEdgesIntersected[num + 1], other.TopViewEdgesIntersected[num2], other.TopViewEdgesIntersected[num2 + 1]);
					if (lineIntersectionResult4.Hit)
					{
						wall.InnerPoly.Points[num5].CopyValuesFrom(lineIntersectionResult4.IntersectionPoint);
						other.InnerPoly.Points[num6].CopyValuesFrom(lineIntersectionResult4.IntersectionPoint);
						flag3 = true;
					}
				}
			}
			// Flags are set only after both crossings succeeded. A failed join can still be taken
			// up by a later pair in the search.
			if (flag3)
			{
				if (IntersectionLocation.Beginning == location)
				{
					wall.intersectionHandledBeginning = true;
				}
				if (IntersectionLocation.End == location)
				{
					wall.intersectionHandledEnd = true;
				}
				if (IntersectionLocation.Beginning == otherLocation)
				{
					other.intersectionHandledBeginning = true;
				}
				if (IntersectionLocation.End == otherLocation)
				{
					other.intersectionHandledEnd = true;
				}
			}
		}

		/// <summary>
		/// Returns the first other wall whose beginning corner 0 or end corner 2 lies at point. The
		/// end is taken from that wall's record of wall. Used to walk the chain of walls around a
		/// junction. Returns null when none is found.
		/// </summary>
		private static BaseWall FindWallAtPoint(BaseWall wall, BaseObjectCollList walls, Vector2 point)
		{
			foreach (BaseObject bo in walls)
			{
				BaseWall baseWall = (BaseWall)bo;
				if (baseWall != wall)
				{
					IntersectionLocation intersectionLocation = GetIntersectionLocation(baseWall, wall);
					if (intersectionLocation == IntersectionLocation.Beginning && baseWall.TopViewEdgesIntersected[0].NearEqual(point))
					{
						return baseWall;
					}
					if (intersectionLocation == IntersectionLocation.End && baseWall.TopViewEdgesIntersected[2].NearEqual(point))
					{
						return baseWall;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Probe corner for an end: corner 3 for the beginning, corner 1 for the end, and null for
		/// Between or None. FindWallAtPoint looks for it as the next wall's corner 0 or 2.
		/// </summary>
		private static Vector2 GetEndPoint(BaseWall wall, IntersectionLocation location)
		{
			switch (location)
			{
				case IntersectionLocation.Beginning:
					return wall.TopViewEdgesIntersected[3];
				case IntersectionLocation.End:
					return wall.TopViewEdgesIntersected[1];
				default:
					return null;
			}
		}

		/// <summary>
		/// Joins wall directly with the wall in FixedIntersectedWallBeginning or
		/// FixedIntersectedWallEnd, skipping the search in IntersectJunction. This needs a
		/// non-Between location, HasFixedIntersection for that end, a non-null partner, and a
		/// record of wall in the partner's list. The partner's location comes from that record. The
		/// result is true once the join was attempted, after all walls are resynced.
		/// </summary>
		private static bool ApplyFixedIntersection(BaseWall wall, BaseObjectCollList walls, IntersectionLocation location)
		{
			if (IntersectionLocation.Between == location)
			{
				return false;
			}
			if (!wall.HasFixedIntersection(IntersectionLocation.Beginning == location))
			{
				return false;
			}
			Vector2 vector = GetEndPoint(wall, location);
			BaseWall baseWall = (IntersectionLocation.Beginning == location) ? wall.FixedIntersectedWallBeginning : wall.FixedIntersectedWallEnd;
			if (baseWall == null)
			{
				return false;
			}
			IntersectionLocation intersectionLocation = IntersectionLocation.None;
			foreach (IntersectionWall iw in baseWall.intersectedWalls)
			{
				if (iw.WallGuid == wall.ObjectGuid)
				{
					intersectionLocation = iw.Location;
					break;
				}
			}
			if (intersectionLocation == IntersectionLocation.None)
			{
				return false;
			}
			JoinCorners(wall, baseWall, vector, location, intersectionLocation);
			AdjustNeighbourWalls(wall, baseWall, walls);
			foreach (BaseObject bo in walls)
			{
				BaseWall baseWall2 = (BaseWall)bo;
				SyncNeighbourSegments(baseWall2);
				baseWall2.BuildEdgesFromSegments(false);
			}
			return true;
		}

		/// <summary>
		/// Resolves one end of wall against the walls in walls. For Between, only flags change.
		/// Otherwise the caller's list is reordered, a fixed partner is tried, and then ordered
		/// pairs are tried until one can be joined. As a last resort a chain of walls around the
		/// junction is walked. Lists with fewer than two walls are left alone.
		/// </summary>
		private static void IntersectJunction(BaseWall wall, BaseObjectCollList walls, IntersectionLocation location)
		{
			if (walls.Count <= 1)
			{
				return;
			}
			if (location == IntersectionLocation.Between)
			{
				// Between: each neighbour's end meets wall's side. Those ends are marked handled
				// so the neighbours' own passes skip them, and no geometry changes.
				foreach (BaseObject bo in walls)
				{
					BaseWall baseWall = (BaseWall)bo;
					foreach (IntersectionWall iw in baseWall.intersectedWalls)
					{
						if (iw.WallGuid != wall.ObjectGuid)
						{
							continue;
						}
						if (iw.Location == IntersectionLocation.Beginning)
						{
							baseWall.intersectionHandledBeginning = true;
						}
						if (iw.Location == IntersectionLocation.End)
						{
							baseWall.intersectionHandledEnd = true;
						}
					}
				}
				return;
			}

			BaseWall baseWall2 = null;
			for (int i = 0; i < walls.Count; i++)
			{
				BaseWall baseWall3 = (BaseWall)walls[i];
				// An equal-thickness neighbour is moved to the front, so after wall is inserted it
				// comes second and the pair search tries wall with it first.
				if (Util.NearEqual(baseWall3.Thickness, wall.Thickness))
				{
					baseWall2 = baseWall3;
					break;
				}
			}
			if (baseWall2 != null)
			{
				walls.Remove(baseWall2);
				walls.Insert(0, baseWall2);
			}
			walls.Insert(0, wall);
			BaseWall baseWall4 = wall;
			IntersectionLocation intersectionLocation = location;
			BuildingWallType buildingWallType = GetWallType(baseWall4, intersectionLocation == IntersectionLocation.Beginning);
			Vector2 p = GetEndPoint(baseWall4, intersectionLocation);
			IntersectionLocation intersectionLocation2 = IntersectionLocation.None;
			BuildingWallType buildingWallType2 = buildingWallType;
			// A fixed partner cuts the pair search below short.
			bool flag = ApplyFixedIntersection(wall, walls, location);
			foreach (BaseObject bo2 in walls)
			{
				BaseWall fw = (BaseWall)bo2;
				if (flag)
				{
					break;
				}
				foreach (BaseObject bo3 in walls)
				{
					BaseWall baseWall6 = (BaseWall)bo3;
					if (fw == baseWall6)
					{
						continue;
					}
					// Both records are read: where fw meets baseWall6 and where baseWall6 meets
					// fw. The end types derived from them must be compatible.
					intersectionLocation = GetIntersectionLocation(fw, baseWall6);
					intersectionLocation2 = GetIntersectionLocation(baseWall6, fw);
					buildingWallType = GetWallType(fw, intersectionLocation == IntersectionLocation.Beginning);
					buildingWallType2 = GetWallType(baseWall6, intersectionLocation2 == IntersectionLocation.Beginning);
					bool flag2 = true;
					// Only the second wall's end is checked for being handled already.
					if (IntersectionLocation.Beginning == intersectionLocation2 && baseWall6.intersectionHandledBeginning)
					{
						flag2 = false;
					}
					if (IntersectionLocation.End == intersectionLocation2 && baseWall6.intersectionHandledEnd)
					{
						flag2 = false;
					}
					if (flag2 && AreCompatibleTypes(buildingWallType, buildingWallType2))
					{
						p = GetEndPoint(fw, intersectionLocation);
						JoinCorners(fw, baseWall6, p, intersectionLocation, intersectionLocation2);
						flag = true;
						AdjustNeighbourWalls(fw, baseWall6, walls);
						foreach (BaseObject bo4 in walls)
						{
							BaseWall baseWall7 = (BaseWall)bo4;
							SyncNeighbourSegments(baseWall7);
							baseWall7.BuildEdgesFromSegments(false);
						}
						break;
					}
				}
			}
			// No pair was joined, so the walk starts from wall's probe corner and follows
			// FindWallAtPoint from wall to wall.
			if (!flag)
			{
				baseWall4 = wall;
				intersectionLocation = location;
				buildingWallType = GetWallType(baseWall4, intersectionLocation == IntersectionLocation.Beginning);
				p = GetEndPoint(baseWall4, intersectionLocation);
				BaseWall baseWall8 = null;
				intersectionLocation2 = IntersectionLocation.None;
				while (true)
				{
					// The walk ends without a join when no wall lies at the probe corner or when
					// it comes back to wall.
					baseWall8 = FindWallAtPoint(baseWall4, walls, p);
					if (null == baseWall8 || baseWall8 == wall)
					{
						break;
					}
					intersectionLocation2 = GetIntersectionLocation(baseWall8, baseWall4);
					buildingWallType2 = GetWallType(baseWall8, intersectionLocation2 == IntersectionLocation.Beginning);
					bool flag3 = true;
					if (IntersectionLocation.Beginning == intersectionLocation2 && baseWall8.intersectionHandledBeginning)
					{
						flag3 = false;
					}
					if (IntersectionLocation.End == intersectionLocation2 && baseWall8.intersectionHandledEnd)
					{
						flag3 = false;
					}
					if (flag3)
					{
						JoinCorners(baseWall4, baseWall8, p, intersectionLocation, intersectionLocation2);
						flag = true;
						AdjustNeighbourWalls(baseWall4, baseWall8, walls);
						return;
					}
					// That end was already handled, so the walk moves on to this wall and probes
					// from its corner for the end that was reached. Example: reaching a wall's
					// beginning probes its corner 3 next.
					baseWall4 = baseWall8;
					p = GetEndPoint(baseWall4, intersectionLocation2);
					intersectionLocation = intersectionLocation2;
					buildingWallType = buildingWallType2;
				}
			}
		}

		/// <summary>
		/// Pulls the side segments next to wall onto its current corners. The first and last
		/// segments of side 0 and of side 2 are paired with their linked previous or next segment.
		/// When a pair is parallel and neither end is already in place, both ends move to wall's
		/// corner and the owning wall's edges are rebuilt. Outlines with fewer than four points are
		/// skipped.
		/// </summary>
		private static void SyncNeighbourSegments(BaseWall wall)
		{
			WallSegment wallSegment = null;
			WallSegment wallSegment2 = null;
			WallSegment wallSegment3 = null;
			if (wall.InnerPoly.PointCount < 4)
			{
				return;
			}
			if (wall.WallSides[0].Segments != null)
			{
				if (wall.WallSides[0].Segments.Count > 0)
				{
					wallSegment = wall.WallSides[0].Segments[0];
					wallSegment2 = wallSegment.Previous;
					if (wallSegment2 != null)
					{
						BaseWall owner = wallSegment2.WallSide.Owner;
						Vector2 v = wallSegment.p2.SubtractNormalized(wallSegment.p1);
						Vector2 v2 = wallSegment2.p2.SubtractNormalized(wallSegment2.p1);
						// Only parallel segments, in either orientation, are joined end to end.
						if (v.NearEqual(v2) || v.NearEqual(v2.Inverted()))
						{
							// Corner of the owning wall where the previous segment is expected to
							// end: 1, or 3 when its side is Left.
							int num = 1;
							if (wallSegment2.WallSide.Location == WallFaceLocation.Left)
							{
								num = 3;
							}
							// Nothing moves when this segment already starts at corner 0 or the
							// previous segment already ends at the owner's corner.
							if (!wallSegment.p1.NearEqual(wall.InnerPoly.Points[0], Tolerance))
							{
								if (!wallSegment2.p2.NearEqual(owner.InnerPoly.Points[num]))
								{
									wallSegment.p1.CopyValuesFrom(wall.InnerPoly.Points[0]);
									wallSegment2.p2.CopyValuesFrom(wall.InnerPoly.Points[0]);
									owner.BuildEdgesFromSegments(false);
								}
							}
						}
					}
					// Same step for the last segment of side 0 and the segment after it, meeting
					// at corner 1. The owner's corner is 0, or 2 for a Left side.
					wallSegment = wall.WallSides[0].Segments[wall.WallSides[0].Segments.Count - 1];
					wallSegment3 = wallSegment.Next;
					if (wallSegment3 != null)
					{
						BaseWall owner2 = wallSegment3.WallSide.Owner;
						Vector2 v3 = wallSegment.p2.SubtractNormalized(wallSegment.p1);
						Vector2 v4 = wallSegment3.p2.SubtractNormalized(wallSegment3.p1);
						if (v3.NearEqual(v4) || v3.NearEqual(v4.Inverted()))
						{
							int num2 = 0;
							if (wallSegment3.WallSide.Location == WallFaceLocation.Left)
							{
								num2 = 2;
							}
							if (!wallSegment.p2.NearEqual(wall.InnerPoly.Points[1], Tolerance))
							{
								if (!wallSegment3.p1.NearEqual(owner2.InnerPoly.Points[num2], Tolerance))
								{
									wallSegment.p2.CopyValuesFrom(wall.InnerPoly.Points[1]);
									wallSegment3.p1.CopyValuesFrom(wall.InnerPoly.Points[1]);
									owner2.BuildEdgesFromSegments(false);
								}
							}
						}
					}
				}
			}
			// Side 2 repeats the procedure with wall's corners 2 and 3.
			if (wall.WallSides[2].Segments != null)
			{
				if (wall.WallSides[2].Segments.Count > 0)
				{
					wallSegment = wall.WallSides[2].Segments[0];
					wallSegment2 = wallSegment.Previous;
					if (wallSegment2 != null)
					{
						BaseWall owner3 = wallSegment2.WallSide.Owner;
						Vector2 v5 = wallSegment.p2.SubtractNormalized(wallSegment.p1);
						Vector2 v6 = wallSegment2.p2.SubtractNormalized(wallSegment2.p1);
						if (v5.NearEqual(v6) || v5.NearEqual(v6.Inverted()))
						{
							int num3 = 1;
							if (wallSegment2.WallSide.Location == WallFaceLocation.Left)
							{
								num3 = 3;
							}
							if (!wallSegment.p1.NearEqual(wall.InnerPoly.Points[2], Tolerance))
							{
								if (!wallSegment2.p2.NearEqual(owner3.InnerPoly.Points[num3]))
								{
									wallSegment.p1.CopyValuesFrom(wall.InnerPoly.Points[2]);
									wallSegment2.p2.CopyValuesFrom(wall.InnerPoly.Points[2]);
									owner3.BuildEdgesFromSegments(false);
								}
							}
						}
					}
					wallSegment = wall.WallSides[2].Segments[wall.WallSides[2].Segments.Count - 1];
					wallSegment3 = wallSegment.Next;
					if (wallSegment3 != null)
					{
						BaseWall owner4 = wallSegment3.WallSide.Owner;
						Vector2 v7 = wallSegment.p2.SubtractNormalized(wallSegment.p1);
						Vector2 v8 = wallSegment3.p2.SubtractNormalized(wallSegment3.p1);
						if (v7.NearEqual(v8) || v7.NearEqual(v8.Inverted()))
						{
							int num4 = 0;
							if (wallSegment3.WallSide.Location == WallFaceLocation.Left)
							{
								num4 = 2;
							}
							if (!wallSegment.p2.NearEqual(wall.InnerPoly.Points[3], Tolerance))
							{
								if (!wallSegment3.p1.NearEqual(owner4.InnerPoly.Points[num4], Tolerance))
								{
									wallSegment.p2.CopyValuesFrom(wall.InnerPoly.Points[3]);
									wallSegment3.p1.CopyValuesFrom(wall.InnerPoly.Points[3]);
									owner4.BuildEdgesFromSegments(false);
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Moves w to the front of the layer's wall list and resets every wall's InnerPoly to its
		/// TopViewEdgesIntersected corners. No joining is done here. Layers with one wall or none
		/// are left unchanged.
		/// </summary>
		public static void AddOneWall(BaseWall w, BFoil foil, bool breakNewWall, bool updateWalls, bool updateViewMan, BaseObjectCollList affectedWalls)
		{
			BaseObjectCollList baseObjectCollList = CollectWalls(foil);
			if (baseObjectCollList.Count <= 1)
			{
				return;
			}
			baseObjectCollList.Remove(w);
			baseObjectCollList.Insert(0, w);
			foreach (BaseObject bo in baseObjectCollList)
			{
				BaseWall baseWall = (BaseWall)bo;
				baseWall.InnerPoly.CopyValuesFrom(baseWall.TopViewEdgesIntersected);
			}
		}

		/// <summary>
		/// Runs IntersectAll over the whole foil with the given affectedWalls.
		/// </summary>
		public static void RemoveOneWall(BaseWall w, BFoil foil, bool updateWalls, bool updateViewMan, BaseObjectCollList affectedWalls)
		{
			WallLayoutIntersector.IntersectAll(foil, affectedWalls);
		}

		/// <summary>
		/// Runs the IntersectWall path for every wall on the layer in list order. CollectWalls
		/// clears all flags first, and ends marked while handling an earlier wall are skipped for
		/// later ones. Layers with one wall or none are skipped.
		/// </summary>
		public static void UpdateOneWall(BaseWall w, BFoil foil, bool updateWalls, bool updateViewMan, BaseObjectCollList affectedWalls)
		{
			BaseObjectCollList baseObjectCollList = CollectWalls(foil);
			if (baseObjectCollList.Count <= 1)
			{
				return;
			}
			foreach (BaseObject bo in baseObjectCollList)
			{
				IntersectWall((BaseWall)bo, affectedWalls, foil);
			}
		}

		/// <summary>
		/// Main pass. It needs a foil and an affectedWalls list that already holds at least two
		/// entries; otherwise nothing happens. Each wall with recorded neighbours has its beginning
		/// and end resolved unless already handled, and then its Between contacts. The wall and its
		/// neighbours are cleaned up and compared with snapshots. At the end every affected wall is
		/// resynced and rebuilt from its segments.
		/// </summary>
		public static void IntersectAll(BFoil foil, BaseObjectCollList affectedWalls)
		{
			if (null == foil)
			{
				return;
			}
			if (affectedWalls.Count <= 1)
			{
				return;
			}
			BaseObjectCollList baseObjectCollList = CollectWalls(foil);
			if (baseObjectCollList.Count <= 1)
			{
				return;
			}
			foreach (BaseObject bo in baseObjectCollList)
			{
				BaseWall baseWall = (BaseWall)bo;
				baseWall.intersectionHandledBeginning = false;
				baseWall.intersectionHandledEnd = false;
			}
			foreach (BaseObject bo2 in baseObjectCollList)
			{
				BaseWall baseWall2 = (BaseWall)bo2;
				if (baseWall2.intersectedWalls.Count == 0)
				{
					continue;
				}
				// Snapshot of the outline, compared afterwards to decide whether the wall belongs
				// in affectedWalls.
				Poly2 poly = new Poly2(baseWall2.InnerPoly);
				BaseObjectCollList baseObjectCollList2 = new BaseObjectCollList();
				BaseObjectCollList baseObjectCollList3 = new BaseObjectCollList();
				BaseObjectCollList baseObjectCollList4 = new BaseObjectCollList();
				BaseObjectCollList baseObjectCollList5 = new BaseObjectCollList();
				// Snapshots of the neighbours' outlines, aligned by index with
				// baseObjectCollList2, which may hold a neighbour more than once.
				Poly2List poly2List = new Poly2List();
				foreach (IntersectionWall iw in baseWall2.intersectedWalls)
				{
					// Neighbours that cannot be found, or that are DivideRoomWall instances, are
					// ignored. The rest are grouped by where on this wall they meet it.
					BaseWall baseWall3 = foil.Document.FindBaseObjectByGuid(iw.WallGuid) as BaseWall;
					if (null != baseWall3 && !(baseWall3 is DivideRoomWall))
					{
						baseObjectCollList2.Add(baseWall3);
						poly2List.Add(new Poly2(baseWall3.InnerPoly));
						switch (iw.Location)
						{
							case IntersectionLocation.Beginning:
								AddUnique(baseWall3, baseObjectCollList3);
								break;
							case IntersectionLocation.End:
								AddUnique(baseWall3, baseObjectCollList4);
								break;
							case IntersectionLocation.Between:
								AddUnique(baseWall3, baseObjectCollList5);
								break;
						}
					}
				}
				// Ends already handled through a neighbour's junction are skipped.
				if (!baseWall2.intersectionHandledBeginning)
				{
					IntersectJunction(baseWall2, baseObjectCollList3, IntersectionLocation.Beginning);
				}
				if (!baseWall2.intersectionHandledEnd)
				{
					IntersectJunction(baseWall2, baseObjectCollList4, IntersectionLocation.End);
				}
				// Between contacts are always processed; they only set neighbour flags.
				IntersectJunction(baseWall2, baseObjectCollList5, IntersectionLocation.Between);
				baseWall2.InnerPoly.Closed = true;
				// The outline is closed and thinned within Tolerance before it is compared with
				// the snapshot.
				baseWall2.InnerPoly.RemoveUnnecessaryPoints(Tolerance);
				if (!baseWall2.InnerPoly.AllPointsEqual(poly, true))
				{
					AddUnique(baseWall2, affectedWalls);
				}
				int num = 0;
				while (num < baseObjectCollList2.Count)
				{
					BaseWall baseWall4 = (BaseWall)baseObjectCollList2[num];
					// A neighbour left with an invalid outline falls back to its TopViewEdges
					// corners.
					if (!baseWall4.InnerPoly.IsValid)
					{
						baseWall4.InnerPoly.CopyValuesFrom(baseWall4.TopViewEdges);
					}
					baseWall4.InnerPoly.Closed = true;
					baseWall4.InnerPoly.RemoveUnnecessaryPoints(Tolerance);
					if (!baseWall4.InnerPoly.AllPointsEqual(poly2List[num], true))
					{
						AddUnique(baseWall4, affectedWalls);
					}
					num++;
				}
			}
			// Iterating affectedWalls also covers walls the caller put there before the call, not
			// only walls changed here.
			foreach (BaseObject bo3 in affectedWalls)
			{
				BaseWall baseWall5 = (BaseWall)bo3;
				SyncNeighbourSegments(baseWall5);
				baseWall5.BuildEdgesFromSegments(false);
			}
		}

		/// <summary>
		/// A null wall, or one without recorded neighbours, skips the pass. Otherwise the whole
		/// foil is processed.
		/// </summary>
		public static void IntersectAll(BaseWall newWall, BFoil foil, BaseObjectCollList affectedWalls)
		{
			if (null == newWall || 0 == newWall.intersectedWalls.Count)
			{
				return;
			}
			WallLayoutIntersector.IntersectAll(foil, affectedWalls);
		}
	}
}
