/*
 * Draws a wall's plan view and builds the box shapes used as its cursor, and also finds walls on
 * the next story and measures wall length. DrawWallFaces walks the four wall sides and draws each
 * segment with the wall's face line styles. Where a side runs past cut-out polygons, it clips a
 * strip along the segment against them and draws reveal lines through the gap. DrawSideMarker
 * marks the chosen side with a red line and an arrow. AdjustLength, the cursor builders and
 * GetSegmentsFromOpening all read the same wallSides array, where index 0 is the right face and
 * index 2 the left face.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Editing.AssignProperties;
using Brivelin.CyCore.Quantities;
using Brivelin.CyMath;
using static Brivelin.CyMath.Geo2D.Intersection2;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC.Model;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements
{
	#region class BaseWall

	// class that represents common elements of the walls with custom editing support
	public partial class BaseWall : AECElement,
								        IAnchorPointsProvider, IMeasureIntersectionLinesProvider, IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider, ICustomTaskProvider, IResizableObject
	{
		#region override methods
		/// <summary>
		/// Draws every wall side segment into the view. Sides 1 and 3 are always drawn whole; sides
		/// 0 and 2 are drawn whole only where no cut-out edge overlaps them, and otherwise are
		/// split around the cut-outs with reveal lines. Inside segments take successive entries of
		/// WallFaceLineProps, while other segments use entry 0.
		/// </summary>
		private void DrawWallFaces(ViewMan2D view, Poly2List cutOuts)
		{
			if (this.wallSides == null)
				return;
			// With one line style, inside segments reuse entry 0. With more, they start at entry 1
			// and step forward, then stay on the last entry. For example, with 3 entries the
			// inside segments get styles 1, 2, 2, 2 and so on.
			int faceIndex = 1;
			if (((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps).Count == 1)
				faceIndex = 0;

			for (int sideIndex = 0; sideIndex < 4; sideIndex++)
			{
				WallSide side = this.wallSides[sideIndex];
				foreach (WallSegment segment in side.Segments)
				{
					if (Util.NearEqual(segment.Length, 0.0))
						continue;

					var flags = V2DObjectBehaviorFlags.Visualize_EdgeOnly | V2DObjectBehaviorFlags.Selectable_ByEdge | V2DObjectBehaviorFlags.Selectable_ByEdgeEndPoint;

					// While a segment is selected, every other segment loses edge selection and
					// shows its points, so only the selected segment can be picked by its edge.
					if (this.selectedSegment != null)
					{
						flags = V2DObjectBehaviorFlags.Visualize_EdgeOnly | V2DObjectBehaviorFlags.Selectable_ByEdgeEndPoint | V2DObjectBehaviorFlags.Visualize_ShowPoints;
						if (ReferenceEquals(segment, selectedSegment))
							flags = V2DObjectBehaviorFlags.Visualize_EdgeOnly | V2DObjectBehaviorFlags.Selectable_ByEdge | V2DObjectBehaviorFlags.Selectable_ByEdgeEndPoint;
					}

					// End sides, or a wall with no cut-outs, need no clipping, so the whole
					// segment is drawn and the loop moves on.
					if ((sideIndex == 1) || (sideIndex == 3) || (cutOuts.Count == 0))
					{
						if (Util.NearZero(segment.p1.GetDistanceTo(segment.p2)))
							continue;

						// End sides always use the first style and never advance faceIndex; only
						// inside segments of sides 0 and 2 consume styles.
						if ((sideIndex == 1) || (sideIndex == 3) || (!segment.IsInside))
							view.InsertLineSegment(this, new Vector3(segment.p1), new Vector3(segment.p2), ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps)[0], flags);
						else
						{
							view.InsertLineSegment(this, new Vector3(segment.p1), new Vector3(segment.p2), ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps)[faceIndex], flags);
							if ((faceIndex + 1) < ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps).Count) faceIndex++;
						}
						continue;
					}

					//since sides may be functioning differently in case of using different default line styles, all shorter first lines will be rendered in "-both" mode
					//to solve the problem
					if (!OverlapsAnyEdge(segment, cutOuts))
					{
						if (!Util.NearZero(segment.p1.GetDistanceTo(segment.p2)))
						{
							if (!segment.IsInside)
								view.InsertLineSegment(this, new Vector3(segment.p1), new Vector3(segment.p2), ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps)[0], flags);
							else
							{
								view.InsertLineSegment(this, new Vector3(segment.p1), new Vector3(segment.p2), ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps)[faceIndex], flags);
								if ((faceIndex + 1) < ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps).Count) faceIndex++;
							}
						}
					}
					else
					{
						// Builds a strip the width of the wall from this segment toward the
						// opposite side; clipping it against the cut-outs gives the gap shapes.
						Vector2 normal = segment.p2.SubtractNormalized(segment.p1).Perpendiculared();
						Poly2 gapPoly = new Poly2();
						gapPoly.Points.Add(segment.p1);
						gapPoly.Points.Add(segment.p2);
						//
						//this part is used to avoid total joining nearly parallel segments (breaks cutting process)
						if (segment == side.Segments[side.Segments.Count - 1])
						{
							// At the last segment of a side, the strip closes on the first point
							// of the opposite face (side 2 for side 0, otherwise side 0), not on
							// an offset point.
							if ((sideIndex == 0) && (this.wallSides[2].Segments.Count > 0))
							{
								gapPoly.Points.Add(this.wallSides[2].Segments[0].p1);
							}
							else if (this.wallSides[0].Segments.Count > 0)
							{
								gapPoly.Points.Add(this.wallSides[0].Segments[0].p1);
							}
						}
						else
						{
							// Inner segments close the strip with p2 offset by the full thickness
							// along the left normal.
							gapPoly.Points.Add(segment.p2.AddedToPoint(this.Thickness, normal));
						}
						//
						if (segment == side.Segments[0])
						{
							// The first segment of a side mirrors the last-segment case and uses
							// the far end of the opposite face.
							if ((sideIndex == 0) && (this.wallSides[2].Segments.Count > 0))
							{
								gapPoly.Points.Add(this.wallSides[2].Segments[this.wallSides[2].Segments.Count - 1].p2);
							}
							else if (this.wallSides[0].Segments.Count > 0)
							{
								gapPoly.Points.Add(this.wallSides[0].Segments[this.wallSides[0].Segments.Count - 1].p2);
							}
						}
						else
						{
							gapPoly.Points.Add(segment.p1.AddedToPoint(this.Thickness, normal));
						}
						//
						int edgeStart = 0;
						int edgeEnd = 1;
						//
						if (sideIndex == 0)
						{
							edgeStart = 2;
							edgeEnd = 3;
						}
						//
						Poly2List clipped = Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, new Poly2Ex(gapPoly), cutOuts);
						// Each clipped piece is the part of the strip that lies inside a cut-out.
						if ((clipped != null) && (clipped.Count > 0))
						{
							foreach (Poly2 piece in clipped)
							{
								if (piece.IsValid)
								{
									piece.RemoveUnnecessaryPoints();
									// After removing redundant points, a piece needs at least
									// three points to be an area; thinner results are skipped.
									if (piece.PointCount >= 3)
									{
										//check if considered wall edge belongs to cut-out
										int stopIndex = 0;
										int nextIndex = 0;
										// Finds the first piece edge whose two ends both lie on
										// the segment and draws it with the face style. That
										// edge's end index is kept in stopIndex so the walk below
										// knows where it began. Zero-length edges stop the search
										// without drawing.
										for (int pointIndex = 0; pointIndex < piece.PointCount; pointIndex++)
										{
											nextIndex = pointIndex + 1;
											if (nextIndex >= piece.PointCount) nextIndex = 0;
											if (piece.Points[pointIndex].OnLineSegment(segment.p1, segment.p2))
											{
												if (piece.Points[nextIndex].OnLineSegment(segment.p1, segment.p2))
												{
													stopIndex = nextIndex;
													if (!segment.IsInside)
													{
														if (Util.NearZero(piece.Points[pointIndex].GetDistanceTo(piece.Points[nextIndex]))) break;
														view.InsertLineSegment(this, new Vector3(piece.Points[pointIndex]), new Vector3(piece.Points[nextIndex]), ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps)[0], flags);
													}
													else
													{
														if (Util.NearZero(piece.Points[pointIndex].GetDistanceTo(piece.Points[nextIndex]))) break;
														view.InsertLineSegment(this, new Vector3(piece.Points[pointIndex]), new Vector3(piece.Points[nextIndex]), ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps)[faceIndex], flags);
													}
													break;
												}
											}
										}
										//
										if (piece.Points[nextIndex].NearEqual(segment.p2))
										{
											//check geometry cleaning (if is cutout <= T.p1 - T.p2)
											if (clipped.Count > 1) continue;
											//
											Vector2 perpendicular = segment.p2.SubtractNormalized(segment.p1).Perpendiculared();
											// The point 10 units out along the perpendicular only
											// sets a second point, so the line runs across the
											// wall from p1.
											Vector2 farPoint = segment.p1.AddedToPoint(10d, perpendicular);
											LineIntersectionResult hit = Intersection2.IntersectionTwoLines(segment.p1, farPoint, this.topViewEdgesIntersected[edgeStart], this.topViewEdgesIntersected[edgeEnd]);
											if (!hit.Hit) break;
											view.InsertLineSegment(this, new Vector3(segment.p1), new Vector3(hit.IntersectionPoint), this.Props.RevealLineProps, V2DObjectBehaviorFlags.Visualize_EdgeOnly | V2DObjectBehaviorFlags.Visualize_ShowPoints);
											break;
										}
										else
										{
											// Walks around the piece from the point after the face
											// edge and draws each non-zero edge as a reveal line.
											// It stops at a point on the opposite edge, at p1, or
											// when it comes back to stopIndex. At p2, the walk
											// ends before drawing if the next point is already on
											// the opposite edge.
											do
											{
												int followIndex = nextIndex + 1;
												if (followIndex >= piece.PointCount) followIndex = 0;
												if (piece.Points[nextIndex].NearEqual(segment.p2))
												{
													if (piece.Points[followIndex].OnLineSegment(this.topViewEdgesIntersected[edgeStart], this.topViewEdgesIntersected[edgeEnd])) break;
												}
												//
												if (!Util.NearZero(piece.Points[nextIndex].GetDistanceTo(piece.Points[followIndex])))
													view.InsertLineSegment(this, new Vector3(piece.Points[nextIndex]), new Vector3(piece.Points[followIndex]), this.Props.RevealLineProps, V2DObjectBehaviorFlags.Visualize_EdgeOnly | V2DObjectBehaviorFlags.Visualize_ShowPoints);
												//
												if (piece.Points[followIndex].OnLineSegment(this.topViewEdgesIntersected[edgeStart], this.topViewEdgesIntersected[edgeEnd])) break;
												if (piece.Points[followIndex].NearEqual(segment.p1)) break;
												nextIndex++;
												if (nextIndex >= piece.PointCount) nextIndex = 0;
											}
											while (nextIndex != stopIndex);
										}
									}
								}
							}
							//
							if (segment.IsInside && (faceIndex + 1 < ((System.Collections.Generic.List<LineProperties>)Props.WallFaceLineProps).Count)) faceIndex++;
						}
						else
						{
							//
							//there is no cut-outs at all
							Vector2 perpendicular = segment.p2.SubtractNormalized(segment.p1).Perpendiculared();
							// Clipping returned nothing, so only a single reveal across the wall
							// from p1 is drawn.
							Vector2 farPoint = segment.p1.AddedToPoint(10, perpendicular);
							LineIntersectionResult hit = Intersection2.IntersectionTwoLines(segment.p1, farPoint, this.topViewEdgesIntersected[edgeStart], this.topViewEdgesIntersected[edgeEnd]);
							if (hit.Hit)
								view.InsertLineSegment(this, new Vector3(segment.p1), new Vector3(hit.IntersectionPoint), this.Props.RevealLineProps, V2DObjectBehaviorFlags.Visualize_EdgeOnly | V2DObjectBehaviorFlags.Visualize_ShowPoints);
						}
					}
				}
			}
		}

		//uses ctrl key option
		private void DrawSideMarker(ViewMan2D view)
		{
			// Does nothing unless a side is chosen in wallSideNumInput.
			if (this.wallSideNumInput == WallSideNumInput.None)
				return;

			LineProperties lineProps = new LineProperties();
			lineProps.LineColor = System.Drawing.Color.Red;
			lineProps.PenStyle = PenStyle.Solid;
			lineProps.Width = 4f;
			//
			var start = new Vector3(centerLine.p1);
			var end = new Vector3(centerLine.p2);

			// Left marks side 2 from its last end to its first start, and Right marks side 0 from
			// first to last; any other value keeps the center line.
			switch (this.wallSideNumInput)
			{
				case WallSideNumInput.Left:
					start = new Vector3(wallSides[2].Segments[wallSides[2].Segments.Count - 1].p2);
					end = new Vector3(wallSides[2].Segments[0].p1);
					break;

				case WallSideNumInput.Right:
					start = new Vector3(wallSides[0].Segments[0].p1);
					end = new Vector3(wallSides[0].Segments[wallSides[0].Segments.Count - 1].p2);
					break;

				default:
					break;
			}
			view.InsertLineSegment(this, start, end, lineProps, V2DObjectBehaviorFlags.Visualize_EdgeOnly);
			//
			lineProps.Width = 0f;
			// The arrow is drawn filled with no outline, because the line width is reset to 0.
			FillProperties fillProps = new FillProperties();
			fillProps.FillStyle = FillStyle.Solid;
			fillProps.FillColor = System.Drawing.Color.Red;
			//[LEAVE SEPARATE CALCULATION!]
			Poly2 arrow = new Poly2();
			Vector2 middle = new Vector2(start.MidPoint(end));
			Vector2 dir = new Vector2(direction);
			arrow.Points.Add(middle);
			// The arrow tip sits at the marker midpoint, and its base lies 0.2 back along the wall
			// direction with a half-width of 0.1. For a direction (1,0) and midpoint (5,0), the
			// triangle is (5,0), (4.8,0.1), (4.8,-0.1).
			Vector2 arrowBase = middle.AddedToPoint(0.2d, dir.Inverted());
			arrow.Points.Add(arrowBase.AddedToPoint(0.1d, dir.Perpendiculared()));
			arrow.Points.Add(arrowBase.AddedToPoint(0.1d, dir.PerpendicularedRight()));
			arrow.Closed = true;
			view.InsertPoly2(this, arrow, lineProps, fillProps, V2DObjectBehaviorFlags.Visualize_EdgeOnly);
		}

		/// <summary>
		/// Adds a six-quad box along a Line3 to the geometry node: four side faces, then the bottom
		/// and the top. The box runs from LowerLevel to UpperLevel. It returns false and adds
		/// nothing when either argument is null or the data is not a line.
		/// </summary>
		public bool AddCursor3D(IGeo3D geoData, IGeometryNode visObject)
		{
			if (geoData == null || visObject == null)
				return false;

			Line3 line = (geoData as Line3);
			if (line == null)
				return false;

			// Corners are offset halfThickness / 2.0 to each side, so with Thickness 0.4 each
			// corner is 0.1 from the line and the box is 0.2 wide. All texture coordinates are
			// zero.
			double halfThickness = Thickness / 2.0;
			double baseLevel = LowerLevel;
			double height = UpperLevel - LowerLevel;
			var lineDir = new Vector2(line.p2 - line.p1).Normalized();
			var texCoord = new Vector2();
			var start = new Vector2(line.p1);
			var end = new Vector2(line.p2);
			Vector2 left = lineDir.Perpendiculared();
			Vector2 right = lineDir.PerpendicularedRight();
			Vector2 startRight = start.AddedToPoint(halfThickness / 2.0, right);
			Vector2 endRight = end.AddedToPoint(halfThickness / 2.0, right);
			Vector2 endLeft = end.AddedToPoint(halfThickness / 2.0, left);
			Vector2 startLeft = start.AddedToPoint(halfThickness / 2.0, left);

			visObject.AddVertex(startRight.x, startRight.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(endRight.x, endRight.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(endRight.x, endRight.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddVertex(startRight.x, startRight.y, baseLevel + height, texCoord.x, texCoord.y);
			// Each group of four AddVertex calls followed by AddFace makes one quad, so the calls
			// must stay in groups in this order.
			visObject.AddFace();

			visObject.AddVertex(endRight.x, endRight.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(endLeft.x, endLeft.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(endLeft.x, endLeft.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddVertex(endRight.x, endRight.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddFace();

			visObject.AddVertex(endLeft.x, endLeft.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(startLeft.x, startLeft.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(startLeft.x, startLeft.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddVertex(endLeft.x, endLeft.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddFace();

			visObject.AddVertex(startLeft.x, startLeft.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(startRight.x, startRight.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(startRight.x, startRight.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddVertex(startLeft.x, startLeft.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddFace();

			visObject.AddVertex(startRight.x, startRight.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(endRight.x, endRight.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(endLeft.x, endLeft.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddVertex(startLeft.x, startLeft.y, baseLevel, texCoord.x, texCoord.y);
			visObject.AddFace();

			visObject.AddVertex(startRight.x, startRight.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddVertex(endRight.x, endRight.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddVertex(endLeft.x, endLeft.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddVertex(startLeft.x, startLeft.y, baseLevel + height, texCoord.x, texCoord.y);
			visObject.AddFace();

			return true;
		}

		/// <summary>
		/// Returns the same six box faces as Poly3Ex polygons, but offset by Thickness / 2 to each
		/// side and spanning the lowerLevel and upperLevel fields. It returns null for data that is
		/// not a Line3.
		/// </summary>
		public Poly3ExList CursorPolys(IGeo3D geoData, IViewMapGeo viewMap)
		{
			Line3 line = (geoData as Line3);
			if (line == null)
				return null;

			Poly3ExList polys = new Poly3ExList();
			Vector2 start = new Vector2(line.p1);
			Vector2 end = new Vector2(line.p2);
			Vector2 lineDir = end.SubtractNormalized(start);
			Vector3 lowStartRight = new Vector3(start.AddedToPoint(Thickness / 2, lineDir.PerpendicularedRight()), this.lowerLevel);
			Vector3 lowEndRight = new Vector3(end.AddedToPoint(Thickness / 2, lineDir.PerpendicularedRight()), this.lowerLevel);
			Vector3 lowEndLeft = new Vector3(end.AddedToPoint(Thickness / 2, lineDir.Perpendiculared()), this.lowerLevel);
			Vector3 lowStartLeft = new Vector3(start.AddedToPoint(Thickness / 2, lineDir.Perpendiculared()), this.lowerLevel);
			Vector3 highStartRight = new Vector3(start.AddedToPoint(Thickness / 2, lineDir.PerpendicularedRight()), this.upperLevel);
			Vector3 highEndRight = new Vector3(end.AddedToPoint(Thickness / 2, lineDir.PerpendicularedRight()), this.upperLevel);
			Vector3 highEndLeft = new Vector3(end.AddedToPoint(Thickness / 2, lineDir.Perpendiculared()), this.upperLevel);
			Vector3 highStartLeft = new Vector3(start.AddedToPoint(Thickness / 2, lineDir.Perpendiculared()), this.upperLevel);

			Poly3 face = new Poly3();
			face.Points.Add(lowStartRight);
			face.Points.Add(lowEndRight);
			face.Points.Add(highEndRight);
			face.Points.Add(highStartRight);
			polys.Add(new Poly3Ex(face));

			face = new Poly3();
			face.Points.Add(lowEndRight);
			face.Points.Add(lowEndLeft);
			face.Points.Add(highEndLeft);
			face.Points.Add(highEndRight);
			polys.Add(new Poly3Ex(face));

			face = new Poly3();
			face.Points.Add(lowEndLeft);
			face.Points.Add(lowStartLeft);
			face.Points.Add(highStartLeft);
			face.Points.Add(highEndLeft);
			polys.Add(new Poly3Ex(face));

			face = new Poly3();
			face.Points.Add(lowStartLeft);
			face.Points.Add(lowStartRight);
			face.Points.Add(highStartRight);
			face.Points.Add(highStartLeft);
			polys.Add(new Poly3Ex(face));

			face = new Poly3();
			face.Points.Add(lowStartRight);
			face.Points.Add(lowEndRight);
			face.Points.Add(lowEndLeft);
			face.Points.Add(lowStartLeft);
			polys.Add(new Poly3Ex(face));

			face = new Poly3();
			face.Points.Add(highStartRight);
			face.Points.Add(highEndRight);
			face.Points.Add(highEndLeft);
			face.Points.Add(highStartLeft);
			polys.Add(new Poly3Ex(face));

			return polys;
		}
		#endregion
		#region methods
		/// <summary>
		/// Returns walls on the story above or below the given story, or null when there is no
		/// environment, no adjacent story or no walls there. With hit false, every wall on that
		/// story is returned. With hit true and an opening, only walls the opening hits are kept.
		/// Without an opening, only walls whose top-view bounding box contains, lies inside or
		/// intersects this wall's box are kept.
		/// </summary>
		public BaseWallList GetWallsFromAdjacentStory(BStory story, BaseOpening opening, bool above, bool hit)
		{
			BEnvironment environment = AECManager.GetEnvironment(this.Document);
			if (environment == null) return null;
			BStory adjacentStory = environment.CurrentBuilding.GetAdjacentStory(story, above);
			if (adjacentStory == null) return null;
			var objects = environment.GetObjects(ObjectSearchScope.GivenObject, adjacentStory, typeof(BaseWall));
			if ((objects == null) || (objects.Count == 0)) return null;
			BaseWallList walls = new BaseWallList();

			if (opening != null)
			{
				foreach (BaseWall wall in objects)
				{
					if (hit)
					{
						if (AECManager.OpeningHitsWall(opening, wall))
						{
							walls.Add(wall);
						}
					}
					else
						walls.Add(wall);
				}
			}
			else
			{
				BBox2 ownBox = topViewEdges.GetBBox();
				foreach (BaseWall wall in objects)
				{
					if (hit)
					{
						BBox2 wallBox = wall.TopViewEdges.GetBBox();
						// Both orders are tested for containment and intersection, so the result
						// does not depend on which box is the caller.
						if (ownBox.IsInside(wallBox) || wallBox.IsInside(ownBox) || ownBox.Intersect(wallBox) || wallBox.Intersect(ownBox))
							walls.Add(wall);
					}
					else
						walls.Add(wall);
				}
			}
			return walls;
		}

		/// <summary>
		/// Same search, starting from the story that holds this wall.
		/// </summary>
		public BaseWallList GetWallsFromAdjacentStory(BaseOpening opening, bool above, bool hit)
		{
			BStory story = this.ParentStory;
			BaseWallList walls = GetWallsFromAdjacentStory(story, opening, above, hit);
			return walls;
		}

		/// <summary>
		/// Recomputes Length as the distance between the midpoints of the wall's two ends, taking
		/// each end from the first or last points of the side segments.
		/// </summary>
		public void AdjustLength()
		{
			Vector2 startPoint = null;
			Vector2 endPoint = null;
			Vector2 rightPoint = null;
			Vector2 leftPoint = null;
			// Start corners come from the right face's first point (side 0) and the left face's
			// last point (side 2). When a face has no segments, the matching end of side 3 is used
			// instead.
			if (wallSides[0].Segments.Count > 0)
			{
				rightPoint = wallSides[0].Segments[0].p1;
			}
			else if (wallSides[3].Segments.Count > 0)
			{
				rightPoint = wallSides[3].Segments[wallSides[3].Segments.Count - 1].p2;
			}
			if (wallSides[2].Segments.Count > 0)
			{
				leftPoint = wallSides[2].Segments[wallSides[2].Segments.Count - 1].p2;
			}
			else if (wallSides[3].Segments.Count > 0)
			{
				leftPoint = wallSides[3].Segments[0].p1;
			}

			// With both corners the start is their midpoint: (0,0) and (0,0.2) give (0,0.1). With
			// one corner, it is moved half the thickness inward across Direction, so with
			// Thickness 0.2 the move is 0.1.
			if ((rightPoint != null) && (leftPoint != null))
			{
				startPoint = rightPoint.MidPoint(leftPoint);
			}
			else if (rightPoint != null)
			{
				Vector2 dir = new Vector2(this.Direction);
				startPoint = rightPoint.AddedToPoint(this.Thickness / 2.0, dir.Perpendiculared());
			}
			else if (leftPoint != null)
			{
				Vector2 dir = new Vector2(this.Direction);
				startPoint = leftPoint.AddedToPoint(this.Thickness / 2.0, dir.PerpendicularedRight());
			}

			//
			rightPoint = null;
			leftPoint = null;
			//

			if (wallSides[0].Segments.Count > 0)
			{
				// End corners come from the last point of side 0 and the first point of side 2,
				// with side 1 as the fallback.
				rightPoint = wallSides[0].Segments[wallSides[0].Segments.Count - 1].p2;
			}
			else if (wallSides[1].Segments.Count > 0)
			{
				rightPoint = wallSides[1].Segments[0].p1;
			}
			if (wallSides[2].Segments.Count > 0)
			{
				leftPoint = wallSides[2].Segments[0].p1;
			}
			else if (wallSides[1].Segments.Count > 0)
			{
				leftPoint = wallSides[1].Segments[wallSides[1].Segments.Count - 1].p2;
			}

			if ((rightPoint != null) && (leftPoint != null))
			{
				endPoint = rightPoint.MidPoint(leftPoint);
			}
			else if (rightPoint != null)
			{
				Vector2 dir = new Vector2(this.Direction);
				endPoint = rightPoint.AddedToPoint(this.Thickness / 2.0, dir.Perpendiculared());
			}
			else if (leftPoint != null)
			{
				Vector2 dir = new Vector2(this.Direction);
				endPoint = leftPoint.AddedToPoint(this.Thickness / 2.0, dir.PerpendicularedRight());
			}

			// Length is left unchanged if either end could not be found.
			if ((startPoint != null) && (endPoint != null))
			{
				Length = startPoint.GetDistanceTo(endPoint);
			}
		}

		//this function is used to get segments which has been gapped by given opening 
		public WallSegmentList GetSegmentsFromOpening(BaseOpening opening)
		{
			WallSegmentList segments = new WallSegmentList();
			Vector3 location = opening.Transformation.ExtractTranslate();
			Vector2 origin = new Vector2(location);
			Vector2 front = new Vector2(location + opening.RefNormal * Thickness);
			Vector2 back = new Vector2(location + opening.RefNormal.Inverted() * Thickness);

			LineIntersectionResult result;
			// For a BaseCutOut only one probe is used, half the thickness long toward the normal,
			// because back is set equal to front.
			if (opening is BaseCutOut)
			{
				double halfThickness = Thickness / 2.0d;
				front = new Vector2(location + opening.RefNormal * halfThickness);
				back = front;
			}

			foreach (WallSegment segment in wallSides[0].Segments)
			{
				result = Intersection2.IntersectionTwoLines(origin, front, segment.p1, segment.p2);
				// Only a true crossing counts as a hit. The first segment hit on a side ends the
				// search for that side, and Contains prevents adding the same segment twice.
				if ((result.Hit) && (result.Type == LineIntersectionType.Intersect))
				{
					if (!segments.Contains(segment))
						segments.Add(segment);
					break;
				}
				result = Intersection2.IntersectionTwoLines(origin, back, segment.p1, segment.p2);
				if ((result.Hit) && (result.Type == LineIntersectionType.Intersect))
				{
					if (!segments.Contains(segment))
						segments.Add(segment);
					break;
				}
			}

			foreach (WallSegment segment in wallSides[2].Segments)
			{
				result = Intersection2.IntersectionTwoLines(origin, front, segment.p1, segment.p2);
				if ((result.Hit) && (result.Type == LineIntersectionType.Intersect))
				{
					if (!segments.Contains(segment))
						segments.Add(segment);
					break;
				}
				result = Intersection2.IntersectionTwoLines(origin, back, segment.p1, segment.p2);
				if ((result.Hit) && (result.Type == LineIntersectionType.Intersect))
				{
					if (!segments.Contains(segment))
						segments.Add(segment);
					break;
				}
			}
			return segments;
		}
		#endregion
	}
	#endregion
}
