/*
 * Finds the walls in a foil that touch a given wall, and while doing so snaps the given wall's
 * top-view corners and centre-line ends onto those neighbours. GetTouchingWalls filters each
 * candidate, then tries a polygon overlap test, then colinearity tests for DivideRoomWall cases,
 * and finally a corner-by-corner snap against the neighbour's intersected outline. The first test
 * that succeeds adds the neighbour to the result and ends work on it. The wall is mutated for each
 * neighbour it snaps to, so later candidates are tested against the adjusted outline, and the
 * order of foil.BaseObjectList affects the result.
 */
using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC.Model;
namespace Brivelin.CyAEC.Elements.Wall
{
	public sealed partial class WallIntersector
	{
		/// <summary>
		/// Private, so instances can only be created from inside the class; the method shown is
		/// static.
		/// </summary>
		WallIntersector()
		{
		}
		static readonly double DefaultTolerance = 0.001;
		/// <summary>
		/// Used as the distance for both the corner snap test (NearEqual) and the point-on-edge
		/// test (OnLineSegment). It is static and not readonly, so a change affects every later
		/// call, while DefaultTolerance keeps the starting value.
		/// </summary>
		static double Tolerance = 0.001;
		/// <summary>
		/// Returns a new list of the neighbours of wall that pass the filters below and touch it; a
		/// null wall yields an empty list. When stopAtSelf is true the scan ends at the wall's own
		/// entry, so only objects listed before it are considered; otherwise its own entry is
		/// skipped and the whole list is scanned. As a side effect, wall.TopViewEdges, CenterLine
		/// and length may be changed by the snapping below.
		/// </summary>
		static BaseObjectCollList GetTouchingWalls(BaseWall wall,CyCore.BFoil foil,BStory story,bool stopAtSelf)
		{
			BaseObjectCollList touchingWalls = new BaseObjectCollList();
			if (wall == null)
				return touchingWalls;
			Intersection2.PolyRelationType relation = Intersection2.PolyRelationType.None;
			foreach(CyCore.BaseObject baseObject in foil.BaseObjectList)
			{
				// Candidates are taken as BaseWall, DivideRoomWall or BaseBearer; any other object
				// is skipped.
				BaseWall other = baseObject as BaseWall;
				if (!(other != null))
					other = baseObject as DivideRoomWall;
				if (!(other != null))
					other = baseObject as BaseBearer;
				if (!(other != null))
					continue;
				if (other.IntersectionMode == IntersectionMode.AdjustItselfOnly)
					continue;
				// Bearers are matched only with bearers, and non-bearers only with non-bearers.
				if (wall is BaseBearer && !(other is BaseBearer))
					continue;
				if (!(wall is BaseBearer) && other is BaseBearer)
					continue;
				// Identity is compared by ObjectGuid, not by reference.
				if (other.ObjectGuid == wall.ObjectGuid)
				{
					if (!stopAtSelf)
						continue;
					break;
				}
				// Unusable neighbours are skipped: zero length, non-positive height, a centre line
				// whose ends coincide, no IntersectWithInserted flag, rejection by
				// ValidateWallIntersectionProps, or a different Parent.
				if (other.Length.NearZero())
					continue;
				if (other.Props.Height <= 0)
					continue;
				if(other.CenterLine.p1.GetDistanceTo(other.CenterLine.p2).NearZero())
					continue;
				if (!other.IntersectWithInserted)
					continue;
				if (!ValidateWallIntersectionProps(wall,other))
					continue;
				if(other.Parent != wall.Parent)
					continue;
				Poly2List polygons = new Poly2List();
				int wallIndex = polygons.Add(wall.TopViewEdgesIntersected);
				int otherIndex = polygons.Add(other.TopViewEdgesIntersected);
				// The overlap test is tried three ways. It starts with both intersected outlines,
				// then the wall's raw TopViewEdges against the neighbour's intersected outline,
				// then both raw outlines. Only Overlap counts here; any other relation falls
				// through to the later tests.
				relation = Intersection2.RelationTwoPolygons(wall.TopViewEdgesIntersected,other.TopViewEdgesIntersected);
				if (relation == Intersection2.PolyRelationType.None)
					relation = Intersection2.RelationTwoPolygons(wall.TopViewEdges,other.TopViewEdgesIntersected);
				if (relation == Intersection2.PolyRelationType.None)
					relation = Intersection2.RelationTwoPolygons(wall.TopViewEdges,other.TopViewEdges);
				if(relation == Intersection2.PolyRelationType.Overlap)
				{
					int addedIndex = touchingWalls.Add(other);
					continue;
				}
				// Two room-dividing walls touch when their centre lines are colinear, even if
				// their outlines do not overlap.
				if (other is DivideRoomWall && wall is DivideRoomWall)
				{
					Line2 otherLine = new Line2(other.CenterLine);
					Line2 wallLine = new Line2(wall.CenterLine);
					Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(otherLine,wallLine);
					if (result.Hit && result.Type == Intersection2.LineIntersectionType.Colinear)
					{
						int addedIndex = touchingWalls.Add(other);
						continue; 
					}
				}
				// A room-dividing neighbour touches a thick wall when its centre line is colinear
				// with one of the wall's long sides, that is corners 0 to 1 or corners 2 to 3.
				if (other is DivideRoomWall && !(wall is DivideRoomWall))
				{
					Line2 otherLine = new Line2(other.CenterLine);
					Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(otherLine.p1,otherLine.p2,wall.TopViewEdgesIntersected[0],wall.TopViewEdgesIntersected[1]);
					if (result.Hit && result.Type == Intersection2.LineIntersectionType.Colinear)
					{
						int addedIndex = touchingWalls.Add(other);
						continue; 
					}
					result = Intersection2.IntersectionTwoLines(otherLine.p1,otherLine.p2,wall.TopViewEdgesIntersected[2],wall.TopViewEdgesIntersected[3]);
					if (result.Hit && result.Type == Intersection2.LineIntersectionType.Colinear)
					{
						int addedIndex = touchingWalls.Add(other);
						continue; 
					}
				}
				// Mirror of the previous case, with the roles of wall and neighbour swapped.
				if (!(other is DivideRoomWall) && wall is DivideRoomWall)
				{
					Line2 wallLine = new Line2(wall.CenterLine);
					Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wallLine.p1,wallLine.p2,other.TopViewEdgesIntersected[0],other.TopViewEdgesIntersected[1]);
					if (result.Hit && result.Type == Intersection2.LineIntersectionType.Colinear)
					{
						int addedIndex = touchingWalls.Add(other);
						continue; 
					}
					result = Intersection2.IntersectionTwoLines(wallLine.p1,wallLine.p2,other.TopViewEdgesIntersected[2],other.TopViewEdgesIntersected[3]);
					if (result.Hit && result.Type == Intersection2.LineIntersectionType.Colinear)
					{
						int addedIndex = touchingWalls.Add(other);
						continue; 
					}
				}
				// Read once per neighbour. After the first successful adjustment the corner loop
				// breaks, so at most one corner change is made per neighbour.
				Vector2 direction = new Vector2(wall.Direction);
				for (int corner = 0;corner<4;corner++)
				{
					// Corners 0 and 3 sit at the centre line's start and corners 1 and 2 at its
					// end. When a corner lies within Tolerance of a neighbour's corner, it snaps onto
					// that corner, and the opposite corner is rebuilt one thickness away across
					// the wall. For example, with thickness 0.2, the centre end lands 0.1 from
					// each rebuilt corner, and its z is kept.
					if (wall.TopViewEdges[0].NearEqual(other.TopViewEdgesIntersected[corner] , Tolerance))
					{
						double distance = wall.TopViewEdges[0].GetDistanceTo(other.TopViewEdgesIntersected[corner]);
						wall.TopViewEdges[0].CopyValuesFrom(other.TopViewEdgesIntersected[corner]);
						// Corner 3 is placed one thickness along Perpendiculared from corner 0,
						// and in the next case corner 0 is placed along PerpendicularedRight from
						// corner 3, so both cases rebuild the same side of the wall.
						wall.TopViewEdges[3] = wall.TopViewEdges[0].AddedToPoint(wall.Thickness,direction.Perpendiculared());
						wall.CenterLine.p1 = new Vector3(wall.TopViewEdges[0].MidPoint(wall.TopViewEdges[3]),wall.CenterLine.p1.z);
						wall.AdjustLength();
						int addedIndex = touchingWalls.Add(other);
						break;
					}
					else if (wall.TopViewEdges[3].NearEqual(other.TopViewEdgesIntersected[corner] , Tolerance))
					{
						double distance = wall.TopViewEdges[3].GetDistanceTo(other.TopViewEdgesIntersected[corner]);
						wall.TopViewEdges[3].CopyValuesFrom(other.TopViewEdgesIntersected[corner]);
						wall.TopViewEdges[0] = wall.TopViewEdges[3].AddedToPoint(wall.Thickness,direction.PerpendicularedRight());
						wall.CenterLine.p1 = new Vector3(wall.TopViewEdges[0].MidPoint(wall.TopViewEdges[3]),wall.CenterLine.p1.z);
						wall.AdjustLength();
						int addedIndex = touchingWalls.Add(other);
						break;
					}
					else if (wall.TopViewEdges[1].NearEqual(other.TopViewEdgesIntersected[corner] , Tolerance))
					{
						double distance = wall.TopViewEdges[1].GetDistanceTo(other.TopViewEdgesIntersected[corner]);
						// At the end, corners 1 and 2 are handled the same way, and CenterLine.p2
						// is recomputed instead of p1.
						wall.TopViewEdges[1].CopyValuesFrom(other.TopViewEdgesIntersected[corner]);
						wall.TopViewEdges[2] = wall.TopViewEdges[1].AddedToPoint(wall.Thickness,direction.Perpendiculared());
						wall.CenterLine.p2 = new Vector3(wall.TopViewEdges[1].MidPoint(wall.TopViewEdges[2]),wall.CenterLine.p2.z);
						wall.AdjustLength();
						touchingWalls.Add(other);
						break;
					}
					else if (wall.TopViewEdges[2].NearEqual(other.TopViewEdgesIntersected[corner] , Tolerance))
					{
						double distance = wall.TopViewEdges[2].GetDistanceTo(other.TopViewEdgesIntersected[corner]);
						wall.TopViewEdges[2].CopyValuesFrom(other.TopViewEdgesIntersected[corner]);
						wall.TopViewEdges[1] = wall.TopViewEdges[2].AddedToPoint(wall.Thickness,direction.PerpendicularedRight());
						wall.CenterLine.p2 = new Vector3(wall.TopViewEdges[1].MidPoint(wall.TopViewEdges[2]),wall.CenterLine.p2.z);
						wall.AdjustLength();
						int addedIndex = touchingWalls.Add(other);
						break;
					}
					else
					{
						Vector2 centerStart = new Vector2(wall.CenterLine.p1);
						Vector2 centerEnd = new Vector2(wall.CenterLine.p2);
						// The neighbour edge runs from this corner to the next, wrapping from 3
						// back to 0, so over the four iterations every side of its outline is
						// tried.
						int nextCorner = corner + 1;
						if (nextCorner >= 4)
							nextCorner = 0;
						Line2 edge = new Line2(other.TopViewEdgesIntersected[corner], other.TopViewEdgesIntersected[nextCorner]);
						if (edge == null)
							continue;
						// A zero-length edge skips only this corner, not the whole neighbour.
						if (edge.Length.NearZero())
							continue;
						// Here only the centre start is moved, to the foot of the perpendicular on
						// the neighbour's edge, and Reset rebuilds the outline from it. As in the
						// other corner cases below, only a Normal intersection is accepted.
						if (wall.TopViewEdges[0].OnLineSegment(edge.p1,edge.p2 , Tolerance))
						{
							Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wall.TopViewEdges[0] , wall.TopViewEdges[1] , edge.p1 , edge.p2);
							if (result.Hit && result.Type == Intersection2.LineIntersectionType.Normal)
							{
								Vector2 perpendicularPoint = edge.PerpendicularPoint(centerStart);
								if (perpendicularPoint != null)
								{
									wall.CenterLine.p1.x = perpendicularPoint.x;
									wall.CenterLine.p1.y = perpendicularPoint.y;
									wall.Reset(true,true);
									wall.AdjustLength();
									int addedIndex = touchingWalls.Add(other);
									break;
								}
							}
						}
						// The checks run in the order corners 0, 3, 1, 2. A corner that lies on
						// the edge but whose side does not cross it with a Normal result falls
						// through to the next check. If none succeeds, the next neighbour corner
						// is tried.
						if (wall.TopViewEdges[3].OnLineSegment(edge.p1,edge.p2,Tolerance))
						{
							// Corner 3 moves to where the wall side through corners 2 and 3
							// crosses the edge. Corner 0 and the centre start are then rebuilt
							// from it, as in the snap cases.
							Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wall.TopViewEdges[2],wall.TopViewEdges[3],edge.p1,edge.p2);
							if (result.Hit && result.Type == Intersection2.LineIntersectionType.Normal)
							{
								double distance = wall.TopViewEdges[3].GetDistanceTo(result.IntersectionPoint);
								wall.TopViewEdges[3].CopyValuesFrom(result.IntersectionPoint);
								wall.TopViewEdges[0] = wall.TopViewEdges[3].AddedToPoint(wall.Thickness,direction.PerpendicularedRight());
								wall.CenterLine.p1 = new Vector3(wall.TopViewEdges[0].MidPoint(wall.TopViewEdges[3]),wall.CenterLine.p1.z);
								wall.AdjustLength();
								int addedIndex = touchingWalls.Add(other);
								break;
							}
						}
						if (wall.TopViewEdges[1].OnLineSegment(edge.p1,edge.p2,Tolerance))
						{
							// Corner 1 uses the side through corners 0 and 1, and the rebuilt
							// centre end keeps its z.
							Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wall.TopViewEdges[0],wall.TopViewEdges[1],edge.p1,edge.p2);
							if (result.Hit && result.Type == Intersection2.LineIntersectionType.Normal)
							{
								double distance = wall.TopViewEdges[1].GetDistanceTo(result.IntersectionPoint);
								wall.TopViewEdges[1].CopyValuesFrom(result.IntersectionPoint);
								wall.TopViewEdges[2] = wall.TopViewEdges[1].AddedToPoint(wall.Thickness,direction.Perpendiculared());
								wall.CenterLine.p2 = new Vector3(wall.TopViewEdges[1].MidPoint(wall.TopViewEdges[2]),wall.CenterLine.p2.z);
								wall.AdjustLength();
								int addedIndex = touchingWalls.Add(other);
								break;
							}
						}
						if (wall.TopViewEdges[2].OnLineSegment(edge.p1,edge.p2,Tolerance))
						{
							// Corner 2 uses the side through corners 3 and 2. A neighbour for
							// which no corner matches in any iteration is not added.
							Intersection2.LineIntersectionResult result = Intersection2.IntersectionTwoLines(wall.TopViewEdges[3],wall.TopViewEdges[2],edge.p1,edge.p2);
							if (result.Hit && result.Type == Intersection2.LineIntersectionType.Normal)
							{
								double distance = wall.TopViewEdges[2].GetDistanceTo(result.IntersectionPoint);
								wall.TopViewEdges[2].CopyValuesFrom(result.IntersectionPoint);
								wall.TopViewEdges[1] = wall.TopViewEdges[2].AddedToPoint(wall.Thickness,direction.PerpendicularedRight());
								wall.CenterLine.p2 = new Vector3(wall.TopViewEdges[1].MidPoint(wall.TopViewEdges[2]),wall.CenterLine.p2.z);
								wall.AdjustLength();
								int addedIndex = touchingWalls.Add(other);
								break;
							}
						}
					}
				}
				
			}
			// Each neighbour is added at most once per loop step, because every add is followed by
			// continue or break.
			return touchingWalls;
		}
	}
}
