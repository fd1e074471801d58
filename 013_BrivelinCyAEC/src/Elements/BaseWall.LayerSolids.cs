/*
 * Builds and draws a wall's layered makeup. It makes 3D solids for the outer layers from their 2D
 * contours, subtracts clip solids and non-load-bearing layers, links wall-face segments to rooms,
 * and draws the top view of layer fills and separator lines around openings. CreateLayerSolid
 * walks a layer contour together with the segments in wallSides to build side faces with
 * materials, then closes the solid with top and bottom caps. DrawLayers gets each layer's strip
 * from GetLayerContour, merges it with opening footprints through ClipWithOpenings and
 * GetOpeningTopViewPolys, and draws the line between layers with DrawSeparator. All of these share
 * innerPoly, topViewEdges, topViewEdgesIntersected and wallSides, which InitTopViewGeometry resets
 * to empty.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Editing.AssignProperties;
using Brivelin.CyCore.Quantities;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyNcStruct;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Editing;


namespace Brivelin.CyAEC.Elements
{
  public partial class BaseWall : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider, IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider, ICustomTaskProvider, IResizableObject
  {
    /// <summary>
    /// Extrudes contour from baseZ up to baseZ + Height into a closed solid, adds it to Solids and
    /// returns true. Vertical faces along the chosen wall side follow that side's segments, the
    /// remaining contour edges become plain faces, and top and bottom caps close the solid. It
    /// returns false without adding anything for a middle layer or when the chosen side has no
    /// segments.
    /// </summary>
    private bool CreateLayerSolid(Poly2 contour, int layerIndex)
    {
      Solid solid = new Solid();
      // Marks faces that get no material: gap faces between segments, and contour edges that match
      // no end segment.
      int noMaterial = -1;
      Poly3List faces = new Poly3List();
      // Runs parallel to faces: every faces.Add is followed by exactly one material entry, so
      // entry i of the array handed to Construct belongs to face i.
      ArrayList faceMaterials = new ArrayList();
      Poly2 outline = new Poly2();
      double baseZ = transformation.Matrix.Origin.z;
      Matrix34 textureMatrix = Matrix34.FromTwoPoints(centerLine.p1, centerLine.p2);
      textureMatrix.Invert();
      solid.TextureMatrixInverted = textureMatrix;
      // Only the first and last layer get a solid; any index strictly between them returns false.
      // With a single layer, index 0 is both first and last.
      if (layerIndex > 0 && layerIndex < LayoutProps.Layers.Count - 1)
      {
        return false;
      }
      // Picks which wallSides entry (0 or 2) supplies the segmented face. Example: with 3 layers
      // and a Right layout, layerIndex 2 gives side 2 and layerIndex 0 gives side 0.
      int side = 0;
      if ((layerIndex == 0 && this.layoutLocation == WallFaceLocation.Left) || (layerIndex == LayoutProps.Layers.Count - 1 && this.layoutLocation == WallFaceLocation.Right))
      {
        side = 2;
      }
      if (this.wallSides[side].Segments.Count == 0)
      {
        return false;
      }
      int startIndex = 0;

      // Looks for the contour point to start walking from. It compares the normalized difference
      // of the side's last p2 and first p1 with that of last p2 and the contour point, so the
      // match lies on the side's line in the direction of its start. A point equal to
      // innerPoly.Points[1] is skipped. If nothing matches, startIndex stays 0.
      if (side == 0)
      {
        for(int i=0; i<contour.PointCount; i++)
        {
          if (contour.Points[i].NearEqual(innerPoly.Points[1]))
          {
            continue;
          }
          if (!WallSides[0].Segments[WallSides[0].Segments.Count-1].p2.SubtractNormalized(WallSides[0].Segments[0].p1).NearEqual(WallSides[0].Segments[WallSides[0].Segments.Count - 1].p2.SubtractNormalized(contour.Points[i])))
          {
            continue;
          }

          startIndex = i;
          break;
        }
      }

      // Same search for side 2, but without skipping any point.
      if (side == 2)
      {
        for (int i = 0; i < contour.PointCount; i++)
        {
          if (!WallSides[2].Segments[WallSides[2].Segments.Count - 1].p2.SubtractNormalized(WallSides[2].Segments[0].p1).NearEqual(WallSides[2].Segments[WallSides[2].Segments.Count - 1].p2.SubtractNormalized(contour.Points[i])))
          {
            continue;
          }

          startIndex = i;
          break;
        }
      }

      if (this.wallSides[side].Segments.Count == 0)
      {
        return false;
      }

      WallSegment previous = null;
      int segmentIndex = 0;
      // endPoint is the next contour point, wrapping around the end. Example: with 4 points and
      // startIndex 3, endPoint is point 0. startIndex now refers to endPoint for the edge walk
      // below.
      Vector2 startPoint = contour.Points[startIndex];
      startIndex++;
      if (startIndex > contour.PointCount - 1)
      {
        startIndex = 0;
      }
      Vector2 endPoint = contour.Points[startIndex];

      // With several segments, the first face runs from startPoint to the first segment's p2 and
      // each later segment gets its own face. The last segment's face ends at endPoint instead of
      // its p2, so the chain reaches the contour corners.
      if (this.wallSides[side].Segments.Count > 1)
      {
        WallSegment firstSegment = this.wallSides[side].Segments[0];
        Poly3 firstFace = new Poly3();
        firstFace.Points.Add(new Vector3(startPoint, baseZ));
        firstFace.Points.Add(new Vector3(firstSegment.p2, baseZ));
        firstFace.Points.Add(new Vector3(firstSegment.p2, baseZ + Height));
        firstFace.Points.Add(new Vector3(startPoint, baseZ + Height));
        faces.Add(firstFace);
        // A MatID at or beyond Props.Materials.Count falls back to lateralMatID; every
        // segment-based face below uses the same rule.
        if (firstSegment.MatID >= Props.Materials.Count)
        {
          faceMaterials.Add(Props.Materials[this.lateralMatID].VisuMaterialIndex);
        }
        else
        {
          faceMaterials.Add(Props.Materials[firstSegment.MatID].VisuMaterialIndex);
        }
        outline.Points.Add(startPoint);
        previous = firstSegment;
        segmentIndex++;

        while (segmentIndex < this.wallSides[side].Segments.Count)
        {
          WallSegment segment = this.wallSides[side].Segments[segmentIndex];

          // Where consecutive segments don't touch, a face with noMaterial bridges previous.p2 to
          // segment.p1. Its start point also goes into outline, so outline keeps the same order as
          // the faces.
          if (!Util.NearZero(previous.p2.GetDistanceTo(segment.p1)))
          {
            Poly3 gapFace = new Poly3();
            gapFace.Points.Add(new Vector3(previous.p2, baseZ));
            gapFace.Points.Add(new Vector3(segment.p1, baseZ));
            gapFace.Points.Add(new Vector3(segment.p1, baseZ + Height));
            gapFace.Points.Add(new Vector3(previous.p2, baseZ + Height));
            faces.Add(gapFace);
            faceMaterials.Add(noMaterial);
            outline.Points.Add(previous.p2);
          }

          // Incremented before the test so the test detects the last segment, whose face is
          // stretched to endPoint.
          segmentIndex++;
          Poly3 segmentFace = new Poly3();
          segmentFace.Points.Add(new Vector3(segment.p1, baseZ));
          if (segmentIndex >= wallSides[side].Segments.Count)
          {
            segmentFace.Points.Add(new Vector3(endPoint, baseZ));
            segmentFace.Points.Add(new Vector3(endPoint, baseZ + Height));
          }
          else
          {
            segmentFace.Points.Add(new Vector3(segment.p2, baseZ));
            segmentFace.Points.Add(new Vector3(segment.p2, baseZ + Height));
          }
          segmentFace.Points.Add(new Vector3(segment.p1, baseZ + Height));
          faces.Add(segmentFace);
          if (segment.MatID >= Props.Materials.Count)
          {
            faceMaterials.Add(Props.Materials[this.lateralMatID].VisuMaterialIndex);
          }
          else
          {
            faceMaterials.Add(Props.Materials[segment.MatID].VisuMaterialIndex);
          }
          // outline collects the start point of every side face; together with the contour points
          // added later it forms the cap polygon.
          outline.Points.Add(segment.p1);
          previous = segment;
        }
      }
      else
      {
        // One segment: a single face from startPoint to endPoint that takes that segment's
        // material.
        Poly3 singleFace = new Poly3();
        singleFace.Points.Add(new Vector3(startPoint, baseZ));
        singleFace.Points.Add(new Vector3(endPoint, baseZ));
        singleFace.Points.Add(new Vector3(endPoint, baseZ + Height));
        singleFace.Points.Add(new Vector3(startPoint, baseZ + Height));
        faces.Add(singleFace);
        if (this.wallSides[side].Segments[0].MatID >= Props.Materials.Count)
        {
          faceMaterials.Add(Props.Materials[this.lateralMatID].VisuMaterialIndex);
        }
        else
        {
          faceMaterials.Add(Props.Materials[this.wallSides[side].Segments[0].MatID].VisuMaterialIndex);
        }

        outline.Points.Add(startPoint);
      }

      // Walks the remaining contour edges from endPoint around to startPoint, making one vertical
      // face per edge. The loop stops once the current point equals startPoint.
      while (!contour.Points[startIndex].NearEqual(startPoint))
      {
        int nextIndex = startIndex + 1;
        if (nextIndex > contour.PointCount - 1)
        {
          nextIndex = 0;
        }
        Poly3 edgeFace = new Poly3();
        edgeFace.Points.Add(new Vector3(contour.Points[startIndex], baseZ));
        edgeFace.Points.Add(new Vector3(contour.Points[nextIndex], baseZ));
        edgeFace.Points.Add(new Vector3(contour.Points[nextIndex], baseZ + Height));
        edgeFace.Points.Add(new Vector3(contour.Points[startIndex], baseZ + Height));
        faces.Add(edgeFace);
        // An edge face takes the material of wallSides[1] or wallSides[3] when that side has
        // exactly one segment and the edge starts at its p1 or ends at its p2. wallSides[3] is
        // checked second, so it wins when both match.
        int materialIndex = noMaterial;
        if (this.wallSides[1].Segments.Count == 1)
        {
          WallSegment startSegment = this.wallSides[1].Segments[0];
          if (contour.Points[startIndex].NearEqual(startSegment.p1) || contour.Points[nextIndex].NearEqual(startSegment.p2))
          {
            if (startSegment.MatID >= Props.Materials.Count)
            {
              materialIndex = Props.Materials[this.lateralMatID].VisuMaterialIndex;
            }
            else
            {
              materialIndex = Props.Materials[startSegment.MatID].VisuMaterialIndex;
            }
          }
        }

        if (this.wallSides[3].Segments.Count == 1)
        {
          WallSegment endSegment = this.wallSides[3].Segments[0];
          if (contour.Points[startIndex].NearEqual(endSegment.p1) || contour.Points[nextIndex].NearEqual(endSegment.p2))
          {
            if (endSegment.MatID >= Props.Materials.Count)
            {
              materialIndex = Props.Materials[this.lateralMatID].VisuMaterialIndex;
            }
            else
            {
              materialIndex = Props.Materials[endSegment.MatID].VisuMaterialIndex;
            }
          }
        }

        faceMaterials.Add(materialIndex);
        outline.Points.Add(contour.Points[startIndex]);
        startIndex++;
        if (startIndex > contour.PointCount - 1)
        {
          startIndex = 0;
        }
      }

      // The top cap is built before the winding is set, so only the bottom cap at baseZ gets
      // clockwise order.
      faces.Add(new Poly3(outline, baseZ + Height));
      faceMaterials.Add(this.topMatID);
      outline.Winding = Util.WindingRule.Clockwise;
      faces.Add(new Poly3(outline, baseZ));
      faceMaterials.Add(this.bottomMatID);
      // Copies the materials into an array in face order, the form Construct takes alongside
      // faces.
      int[] materials = new int[faceMaterials.Count];
      faceMaterials.CopyTo(materials);
      solid.Construct(faces, materials);
      solid.TextureMatrixInverted = new Matrix34(this.CenterLine.p1, this.CenterLine.p2, true);
      // Tag links the solid to its layer; MaterialInfo is set only when the layout has a material
      // at that index.
      solid.Tag = LayoutProps.Layers[layerIndex];
      if (LayoutProps.Materials.Count > layerIndex)
      {
        solid.MaterialInfo = LayoutProps.Materials[layerIndex];
      }

      this.Solids.Add(solid);
      return true;
    }

    private void OnLayoutUpdated()
    {
    }

    private void InitTopViewGeometry()
    {
      // Replaces the shared top-view geometry with empty polygons and a new side array.
      topViewEdges = new Poly2();
      innerPoly = new Poly2();
      topViewEdgesIntersected = new Poly2();
      wallSides = new WallSideArray();
    }

    /// <summary>
    /// Vertical quad: bottom start, bottom end, top end, top start, all at the given heights.
    /// </summary>
    private WallFacePoly CreateSideFacePoly(WallFaceLocation location, Vector2 start, Vector2 end, double bottom, double top, bool flagA, bool flagB)
    {
      Poly3 poly = new Poly3();
      poly.Points.Add(new Vector3(start.x, start.y, bottom));
      poly.Points.Add(new Vector3(end.x, end.y, bottom));
      poly.Points.Add(new Vector3(end.x, end.y, top));
      poly.Points.Add(new Vector3(start.x, start.y, top));
      return new WallFacePoly(poly, location, flagA, flagB);
    }

    /// <summary>
    /// Horizontal quad with all four corners at height z, in the order given.
    /// </summary>
    private WallFacePoly CreateFlatFacePoly(WallFaceLocation location, Vector2 p1, Vector2 p2, Vector2 p3, Vector2 p4, double z, bool flagA, bool flagB)
    {
      Poly3 poly = new Poly3();
      poly.Points.Add(new Vector3(p1.x, p1.y, z));
      poly.Points.Add(new Vector3(p2.x, p2.y, z));
      poly.Points.Add(new Vector3(p3.x, p3.y, z));
      poly.Points.Add(new Vector3(p4.x, p4.y, z));
      return new WallFacePoly(poly, location, flagA, flagB);
    }

    /// <summary>
    /// Builds a strip of the layer's width on the across side of start-end, extended by LayerStripExtension at both
    /// ends along the wall. It then removes innerPoly and returns the first remaining contour.
    /// Returns null if that contour has fewer than 3 points or the clip gives nothing. start and
    /// end are copies here, so offsetting them has no effect for the caller.
    /// </summary>
    private Poly2 GetLayerContour(int layerIndex, Vector2 start, Vector2 end, WallFaceLocation location)
    {
      Vector2 alongWall = new Vector2(direction);
      // The across direction flips for a Left location, so the strip is built toward the layer
      // side the layout uses.
      Vector2 across = alongWall.Perpendiculared();
      if (location == WallFaceLocation.Left)
      {
        across = alongWall.PerpendicularedRight();
      }

      Poly2 poly = new Poly2();
      Poly2Ex layerArea = new Poly2Ex();
      poly.Points.Add(start.AddedToPoint(BaseWall.LayerStripExtension, alongWall.Inverted()));
      poly.Points.Add(end.AddedToPoint(BaseWall.LayerStripExtension, alongWall));
      poly.Points.Add(poly.Points[1].AddedToPoint(LayoutProps.Layers[layerIndex].Width, across));
      poly.Points.Add(poly.Points[0].AddedToPoint(LayoutProps.Layers[layerIndex].Width, across));
      poly.Closed = true;
      layerArea.Contours.Add(poly);
      // Intersecting with innerPoly keeps only the part of the extended strip that lies inside the
      // wall outline.
      Poly2Ex poly2Ex = new Poly2Ex(Poly2Clipper.Clip(Poly2Clipper.OperationType.Intersection, layerArea, new Poly2Ex(innerPoly)));

      start.AddToPoint(LayoutProps.Layers[layerIndex].Width, across);
      end.AddToPoint(LayoutProps.Layers[layerIndex].Width, across);
      if (poly2Ex != null && poly2Ex.Contours != null)
      {
        if (poly2Ex.ContourCount > 0)
        {
          // Redundant points are removed before the count check, so a degenerate strip drops below
          // 3 points and gives null.
          poly2Ex.Contours[0].RemoveUnnecessaryPoints();
          if (poly2Ex.Contours[0].Points.Count > 2)
          {
            return poly2Ex.Contours[0];
          }
        }
      }

      return null;
    }

    /// <summary>
    /// Subtracts every non-null clip solid that is not empty and passes IntegrityTest from each
    /// solid in Solids. Difference is given a clone rather than the clip list's own solid.
    /// </summary>
    protected override void SubtractSolids(SolidCollList clipSolids)
    {
      foreach (Solid current in Solids)
      {
        foreach (Solid clipSolid in clipSolids)
        {
          if (clipSolid == null)
          {
            continue;
          }

          if (!clipSolid.IsEmpty && clipSolid.IntegrityTest)
          {
            current.Difference((Solid)clipSolid.Clone());
          }
        }
      }
    }

    /// <summary>
    /// Inner walls are left unchanged. For every other wall, the solid of each non-load-bearing
    /// layer is cut from each target. Solids[i] is taken as the solid of layer i.
    /// </summary>
    private void SubtractLayersFrom(SolidCollList solids)
    {
      if (IsInnerWall())
      {
        return;
      }

      for (int i = 0; i < LayoutProps.Layers.Count; i++)
      {
        if (!LayoutProps.Layers[i].LoadBearing)
        {
          foreach (Solid target in solids)
          {
            target.Difference((Solid)Solids[i].Clone());
          }
        }
      }
    }

    /// <summary>
    /// Only sides 0 and 2 are checked. Each segment gets a probe point 0.001 from its midpoint
    /// along the right perpendicular; for example, a segment from (0,0) to (10,0) is probed 0.001
    /// off (5,0). If the probe lies inside the room contour, the segment references that room.
    /// </summary>
    private void AssignRoom(BRoom room)
    {
      for (int i = 0; i < 4; i += 2)
      {
        foreach (WallSegment current in WallSides[i].Segments)
        {
          Vector2 v = current.p2.SubtractNormalized(current.p1).PerpendicularedRight();
          Vector2 vector = Vector2.MidPoint(current.p1, current.p2).AddedToPoint(0.001, v);
          if (room.Contour.IsPointInside(vector))
          {
            current.Reference = room;
          }
        }
      }
    }

    private void OnDocumentChanged(DocumentEventArgs e)
    {
    }

    /// <summary>
    /// Returns Left only when side 0 has a segment referencing a room and side 2 has none. It
    /// returns Right when side 0 has no room, and also when both sides have one.
    /// </summary>
    private WallFaceLocation GetRoomSide()
    {
      bool firstSideHasRoom = false;
      bool secondSideHasRoom = false;

      foreach (WallSegment current in wallSides[0].Segments)
      {
        if (current.Reference != null)
        {
          if (current.Reference is BRoom)
          {
            firstSideHasRoom = true;
          }
        }
      }

      if (!firstSideHasRoom)
      {
        return WallFaceLocation.Right;
      }

      foreach (WallSegment current in wallSides[2].Segments)
      {
        if (current.Reference != null)
        {
          if (current.Reference is BRoom)
          {
            secondSideHasRoom = true;
          }
        }
      }

      if (secondSideHasRoom)
      {
        return WallFaceLocation.Right;
      }

      return WallFaceLocation.Left;
    }

    /// <summary>
    /// Returns an empty list when topViewEdgesIntersected is null. Each opening's top-view polygon
    /// is moved into place with its matrix. Any edge whose two ends both lie on edge 0–1 or edge
    /// 2–3 of topViewEdgesIntersected is shifted parallel by DefaultOpeningExtrudeFaces.
    /// </summary>
    private Poly2List GetOpeningTopViewPolys()
    {
      Poly2List poly2List = new Poly2List();
      if (topViewEdgesIntersected == null)
      {
        return poly2List;
      }

      foreach (object entry in this.Openings)
      {
        BaseOpening baseOpening = entry as BaseOpening;
        if (baseOpening != null)
        {
          Poly3 topViewPoly = baseOpening.GetTopViewPoly();
          if (topViewPoly != null)
          {
            bool moved = false;
            Poly2 poly = new Poly2(topViewPoly);
            poly.Transform(baseOpening.Transformation.Matrix);
            // Sets every opening polygon to the same point order before any edges are moved.
            poly.Winding = Util.WindingRule.CounterClockwise;
            for (int i = 0; i < poly.PointCount; i++)
            {
              int next = i + 1;
              if (next >= poly.PointCount)
              {
                next = 0;
              }
              if (poly.Points[i].OnLineSegment(topViewEdgesIntersected[0], topViewEdgesIntersected[1], true))
              {
                if (poly.Points[next].OnLineSegment(topViewEdgesIntersected[0], topViewEdgesIntersected[1], true))
                {
                  poly.MoveEdgeParallel(i, DefaultOpeningExtrudeFaces);
                  moved = true;
                }
              }
              if (!poly.Points[i].OnLineSegment(topViewEdgesIntersected[2], topViewEdgesIntersected[3], true))
              {
                continue;
              }
              if (poly.Points[next].OnLineSegment(topViewEdgesIntersected[2], topViewEdgesIntersected[3], true))
              {
                poly.MoveEdgeParallel(i, DefaultOpeningExtrudeFaces);
                moved = true;
              }
            }

            // A moved polygon is used as is. Otherwise the opening solid's faces whose plane
            // normal is +Z are flattened into 2D instead.
            if (moved)
            {
              poly2List.Add(poly);
            }
            else if (baseOpening.OpeningSolid != null)
            {
              foreach (Poly3Ex face in baseOpening.OpeningSolid.FacesPolys())
              {
                foreach (Poly3 current in face.Contours)
                {
                  if (current.GetPolygonPlane().Normal.NearEqual(Vector3.unitZ))
                  {
                    poly2List.Add(new Poly2(current));
                  }
                }
              }
            }
          }
        }
      }
      return poly2List;
    }

    /// <summary>
    /// Unites the contour with the opening footprints. With no openings, or an empty union, the
    /// result is a list holding only contour. A null union result is returned as null, and
    /// DrawLayers then draws the unclipped strip.
    /// </summary>
    private Poly2List ClipWithOpenings(Poly2 contour)
    {
      Poly2List openings = GetOpeningTopViewPolys();
      Poly2List poly2List = new Poly2List();
      if (openings.Count > 0)
      {
        poly2List = Poly2Clipper.Clip(Poly2Clipper.OperationType.Union, new Poly2Ex(contour), openings);
      }
      if (poly2List != null)
      {
        if (poly2List.Count == 0)
        {
          poly2List.Add(contour);
        }
      }
      return poly2List;
    }

    /// <summary>
    /// Draws the line from start to end only where it runs outside the openings. Hits count only
    /// where both lambdas lie in 0..1, and they are sorted by distance from start. Example: hits at
    /// distances 2 and 4 on a line of length 10 give the pieces 0–2 and 4–10; with hits at 2, 4, 6
    /// and 8 the pieces are 0–2, 4–6 and 8–10.
    /// </summary>
    private void DrawSeparator(ViewMan2D view, Vector2 start, Vector2 end, LineProperties lineProperties, Poly2List openings)
    {
      Vector2List vector2List = new Vector2List();
      Line2 line = new Line2(start, end);
      Line2List line2List = new Line2List();
      foreach (Poly2 opening in openings)
      {
        foreach (Line2 edge in opening.GetEdges())
        {
          IntersectionResult intersectionResult = edge.Intersection(line);
          if (intersectionResult.IsIntersecting)
          {
            if (intersectionResult.LambdaA >= 0.0 && intersectionResult.LambdaA <= 1.0 && intersectionResult.LambdaB >= 0.0 && intersectionResult.LambdaB <= 1.0)
            {
              vector2List.Add(intersectionResult.Intersection2);
            }
          }
        }
      }

      VectorDistanceComparer comparer = new VectorDistanceComparer(line.p1);
      vector2List.Sort(comparer);
      Vector2List duplicates = new Vector2List();
      // Both points of each near-equal neighbouring pair are dropped, so a point hit by two edges
      // is not treated as a crossing.
      for (int i = 0; i < vector2List.Count - 1; i++)
      {
        if (vector2List[i].NearEqual(vector2List[i + 1]))
        {
          duplicates.Add(vector2List[i]);
          duplicates.Add(vector2List[i + 1]);
        }
      }

      foreach (Vector2 current in duplicates)
      {
        vector2List.Remove(current);
      }

      // Fewer than two hits leaves nothing to cut out, so the whole line is drawn.
      if (vector2List.Count < 2)
      {
        line2List.Add(line);
      }
      else
      {
        if (!start.NearEqual(vector2List[0]))
        {
          line2List.Add(new Line2(start, vector2List[0]));
        }
        for (int j = 1; j < vector2List.Count - 1; j += 2)
        {
          line2List.Add(new Line2(vector2List[j], vector2List[j + 1]));
        }

        if (!end.NearEqual(vector2List[vector2List.Count - 1]))
        {
          line2List.Add(new Line2(vector2List[vector2List.Count - 1], end));
        }
      }
      foreach (Line2 segment in line2List)
      {
        view.InsertLineSegment(this, segment.p1, segment.p2, lineProperties, V2DObjectBehaviorFlags.Measures, 20);
      }
    }

    /// <summary>
    /// Draws nothing if topViewEdges is null. With no layers, it draws innerPoly with a default
    /// fill.
    /// </summary>
    private void DrawLayers(ViewMan2D view, Poly2List openings)
    {
      if (topViewEdges == null)
      {
        return;
      }

      LineProperties lineProperties = new LineProperties();
      lineProperties.LineStyle = LineStyle.Solid;
      if (LayoutProps != null && LayoutProps.Layers.Count > 0)
      {
        // Layers start from edge 0→1 of topViewEdges, or from edge 3→2 for a Left layout.
        Vector2 layerStart = new Vector2(topViewEdges[0]);
        Vector2 layerEnd = new Vector2(topViewEdges[1]);
        if (layoutLocation == WallFaceLocation.Left)
        {
          layerStart = new Vector2(topViewEdges[3]);
          layerEnd = new Vector2(topViewEdges[2]);
        }

        for (int i = 0; i < LayoutProps.Layers.Count; i++)
        {
          Vector2 separatorStart = new Vector2(layerStart);
          Vector2 separatorEnd = new Vector2(layerEnd);
          Intersection2.LineIntersectionResult lineIntersectionResult;
          // The separator ends are trimmed to the wall's end lines: innerPoly edges 3–0 and 1–2
          // when it has exactly 4 points, otherwise the matching edges of topViewEdgesIntersected.
          // A miss keeps the untrimmed end.
          if (innerPoly.PointCount == 4)
          {
            lineIntersectionResult = Intersection2.IntersectionTwoLines(layerStart, layerEnd, innerPoly.Points[3], innerPoly.Points[0]);
          }
          else
          {
            lineIntersectionResult = Intersection2.IntersectionTwoLines(layerStart, layerEnd, topViewEdgesIntersected[3], topViewEdgesIntersected[0]);
          }

          if (lineIntersectionResult.Hit)
          {
            separatorStart = lineIntersectionResult.IntersectionPoint;
          }

          if (innerPoly.PointCount == 4)
          {
            lineIntersectionResult = Intersection2.IntersectionTwoLines(layerStart, layerEnd, innerPoly.Points[1], innerPoly.Points[2]);
          }
          else
          {
            lineIntersectionResult = Intersection2.IntersectionTwoLines(layerStart, layerEnd, topViewEdgesIntersected[1], topViewEdgesIntersected[2]);
          }

          if (lineIntersectionResult.Hit)
          {
            separatorEnd = lineIntersectionResult.IntersectionPoint;
          }

          Poly2 poly = GetLayerContour(i, layerStart, layerEnd, layoutLocation);
          if (poly != null)
          {
            // A layer without its own material entry gets a default fill.
            FillProperties fillStyle = LayoutProps.Materials.Count > i ? LayoutProps.Materials[i].FillStyle : new FillProperties();
            Poly2List poly2List = ClipWithOpenings(poly);
            // Pieces from the union with openings are drawn when there are any; otherwise the
            // plain layer strip is drawn.
            if (poly2List != null && poly2List.Count > 0)
            {
              foreach (Poly2 current in poly2List)
              {
                view.InsertPoly2(this, current, lineProperties, fillStyle, V2DObjectBehaviorFlags.Measures | V2DObjectBehaviorFlags.Selectable);
              }
            }
            else
            {
              view.InsertPoly2(this, poly, lineProperties, fillStyle, V2DObjectBehaviorFlags.Measures | V2DObjectBehaviorFlags.Selectable);
            }
          }

          // No separator is drawn before the first layer or when it has zero length. The line
          // before layer i uses the Separator style of layer i - 1.
          if (i > 0 && !Util.NearZero(separatorStart.GetDistanceTo(separatorEnd)))
          {
            DrawSeparator(view, separatorStart, separatorEnd, LayoutProps.Layers[i - 1].Separator, openings);
          }
        }
        return;
      }

      FillProperties fillProperties = new FillProperties();
      view.InsertPoly2(this, innerPoly, lineProperties, fillProperties, V2DObjectBehaviorFlags.Measures | V2DObjectBehaviorFlags.Selectable);
    }

    /// <summary>
    /// Returns true only when the segment lies collinear with and overlaps some polygon edge,
    /// including the closing edge from the last point to the first. Crossings alone do not count.
    /// </summary>
    private bool OverlapsAnyEdge(WallSegment segment, Poly2List polys)
    {
      foreach (Poly2 current in polys)
      {
        for (int i = 0; i < current.PointCount; i++)
        {
          int next = i + 1;
          if (next >= current.PointCount)
          {
            next = 0;
          }
          Intersection2.LineIntersectionResult lineIntersectionResult = Intersection2.IntersectionTwoLines(current.Points[i], current.Points[next], segment.p1, segment.p2);
          if (lineIntersectionResult.Hit && lineIntersectionResult.Type == Intersection2.LineIntersectionType.Overlapped)
          {
            return true;
          }
        }
      }

      return false;
    }
  }
}
