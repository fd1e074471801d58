/*
 * Builds the wall's solids and scene node, keeps the material IDs of inner wall-face segments
 * consistent, and tracks which walls intersect or are fixed to this one. ConstructSolidGeometry
 * builds one solid per layer contour, or one from the intersected top-view edges when there is no
 * layout, then rebuilds openings and cuts them out. The material methods share innerMatIDs,
 * lateralMatID, Props.Materials and the segments of wall sides 0 and 2: an ID above lateralMatID
 * marks an inner material, and inner IDs are numbered from 3 upward. Reset runs SetInnerMatIDs and
 * then ResetMatIDs, and ResetMatIDs ends in SetInnerSegmentMatIDs, which renumbers the segment IDs
 * after it removes unused materials. Fixed intersections are kept mutual: connecting sets the link
 * on both walls, and disconnecting clears both.
 */
using System;
using System.Collections;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;


using Brivelin.CyCore;
using Brivelin.CyCore.Editing.AssignProperties;
using Brivelin.CyCore.Quantities;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;


using Brivelin.CySolid;

using Brivelin.PrilaZo;

using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements {
  #region BaseWall
  public partial class BaseWall : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider,
    IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider,
    ICustomTaskProvider, IResizableObject {
      #region Construct geometry
      /// <summary>
      /// Returns the visualization node, showing only the visible layers
      /// </summary>
      public override ISceneNode GetVisualizationObject() {
        // Whether the node was null is read before the base call, so UpdateVisualizationObject
        // runs only on the call that found no cached node.
        bool isNew = visualizationObject == null;
        ISceneNode node = base.GetVisualizationObject();
        if (isNew) {
          UpdateVisualizationObject();
        }
        // Each child is first made visible. A child tagged with a BaseLayer then takes that
        // layer's Visible flag, and a child without a layer tag stays visible.
        for (int i = 0; i < node.ChildCount; ++i) {
          ISceneNode child = node.GetChild(i);
          child.Visible = true;
          BaseLayer layer = child.Tag as BaseLayer;
          if (layer != null) {
            child.Visible = layer.Visible;
          }
        }
        return node;
      }
      /// <summary>
      /// Constructs solid geometry for the wall
      /// </summary>
      public override void ConstructSolidGeometry() {
        // The existing scene node is disposed before the solids it was built from are cleared.
        if (visualizationObject != null)
          DisposeVisualizationObject(false);

        ClearSolidGeometry();

        // Degenerate walls with zero length, zero height or coincident center-line points build no
        // geometry, and Solids is left empty.
        if (Util.NearZero(Length) || Props.Height <= 0) {
          return;
        }

        if (Util.NearZero(centerLine.p1.GetDistanceTo(centerLine.p2)))
          return;

        // in some constructions, inner polygon closes in itself: remove in this case
        innerPoly.RemoveUnnecessaryPoints();

        // Once redundant points are removed, fewer than four points cannot bound a wall outline,
        // so the inner polygon is replaced by a copy of the intersected top-view edges.
        if (innerPoly.PointCount < 4)
        {
            innerPoly.Points.Clear();
            innerPoly.CopyValuesFrom(TopViewEdgesIntersected);
        }

        // With no layout a single solid is built from the intersected edges as layer 0, and the
        // layer loop below then runs zero times because its condition also tests LayoutProps.
        if (LayoutProps == null)
          BuildSolid(topViewEdgesIntersected, 0);

        //create layers
        topViewEdgesIntersected.Closed = true;
        // Layers are measured from edges 0 and 1 by default. For a layout on the left face they
        // start from edges 3 and 2, so the layer stack begins on the other face.
        Vector2 initialLeft = new Vector2(topViewEdges[0]);
        Vector2 initialRight = new Vector2(topViewEdges[1]);
        if (layoutLocation == WallFaceLocation.Left) {
          initialLeft = new Vector2(topViewEdges[3]);
          initialRight = new Vector2(topViewEdges[2]);
        }

        // A layer whose contour comes back null gets no solid, but the next layer still uses its
        // own index i, so layer indices stay aligned with LayoutProps.Layers.
        for (int i = 0; LayoutProps != null && i < LayoutProps.Layers.Count; ++i) {
          Poly2 yl = GetLayerContour(i, initialLeft, initialRight, layoutLocation);
          if (yl != null) {
            new Poly3(yl);
            BuildSolid(yl, i);
          }
        }

        // Without a document the openings are not rebuilt, nothing is cut out and no measure lines
        // are written, so the wall keeps only its plain layer solids.
        if (Document == null) {
          return;
        }
        // construct geometry of openings
        foreach (BaseOpening opening in Openings) {
          if (opening.OpeningSolid != null) {
            Document.ViewManRemove(opening, false);
            SetOpeningLocation(opening);
            opening.ConstructSolidGeometry();
            Document.ViewManInsert(opening, false);
          }
        }
        // Openings are cut only after every layer solid has been inserted and every opening has
        // been rebuilt at its new location.
        CutOutOpenings();
        WriteMeasureIntersectionLines();
      }
      /// <summary>
      /// Transforms the solid and adds it to the solids of the object
      /// </summary>
      /// <param name="solid">Solid to insert</param>
      /// <param name="transformation">Matrix of object</param>
      /// <param name="layerIndex"></param>
      public void InsertSolid(Solid solid, Matrix4 transformation,
          int layerIndex) {
        // All three preconditions throw, so the solid is neither transformed nor added unless it,
        // the matrix and Solids all exist.
        if (solid == null)
          throw new BaseArgumentNullException("solid");
        if (transformation == null)
          throw new BaseArgumentNullException("transformation");
        if (Solids == null)
          throw new BaseNullReferenceException("Solids");
  
        // The solid passed in is transformed before it is added to Solids.
        solid.Transform(transformation);

        int index = Solids.Add(solid);
  
      }
      #endregion


      #region Layers
      /// <summary>
      /// Re-applies the stored innerMatIDs in order to the inside segments, side 0 first and then
      /// side 2. Once the list runs out, the remaining inside segments keep their current MatID.
      /// </summary>
      public void ReconstructInnerMatIDs() {
        int counter = 0;
      for (int side = 0; side < 4; side += 2) {
        foreach (WallSegment segment in WallSides[side].Segments) {
          if (!segment.IsInside) continue;
          if (counter < innerMatIDs.Count) {
            segment.MatID = (int)innerMatIDs[counter];
            ++counter;
          }
        }
      }
      }
      /// <summary>
      /// Reconstructs inner materials of the wall
      /// </summary>
        public void ReconstructInnerMatIDs(RoomList rooms) {
          // New inner IDs are numbered from 3 upward, and the counter carries on from side 0 into
          // side 2, so rooms on the two faces get different IDs.
          int matCounter = 3;
          // Each segment is matched to the first room whose contour contains both of its
          // endpoints. Every room tested before that match resets the segment to lateralMatID and
          // clears its Reference.
          for (int i = 0; i < wallSides[0].Segments.Count; ++i) {
            WallSegment segment = wallSides[0].Segments[i];
            WallSegment prevSegment = null;
            if (i > 0)
              prevSegment = wallSides[0].Segments[i - 1];
            foreach (BRoom room in rooms) {
              if (!room.Contour.IsPointInside(segment.p1, true, true) || !room.Contour.IsPointInside(segment.p2, true, true)) {
                segment.MatID = lateralMatID;
                segment.Reference = null;
                continue;
              }
              segment.Reference = room;
              // A segment whose ID is still above lateralMatID keeps it. A segment that lies in
              // the same room as the previous segment shares that segment's ID; for example,
              // segments A and B in room R both get 3, and C in room S gets 4.
              if (segment.MatID > lateralMatID) break;
              if (prevSegment != null && prevSegment.Reference == room) {
                segment.MatID = prevSegment.MatID;
                break;
              }
              // When the counter passes the end of the material list, the segment gets the lateral
              // material through SetInnerMat instead of a new index. The counter still advances.
              if (matCounter < Props.Materials.Count) {
                segment.MatID = matCounter;
                ++matCounter;
              }
              else {
                segment.SetInnerMat((Brivelin.CyAEC.Materials.AECMaterial)Props.Materials[lateralMatID]);
                ++matCounter;
              }
              break;
            }
          }
          // Side 2 follows the same rules as side 0. The two endpoint tests are split here, but
          // they lead to the same result.
          for (int i = 0; i < wallSides[2].Segments.Count; ++i) {
            WallSegment segment = wallSides[2].Segments[i];
            WallSegment prevSegment = null;
            if (i > 0)
              prevSegment = wallSides[2].Segments[i - 1];
            foreach (BRoom room in rooms) {
              if (!room.Contour.IsPointInside(segment.p1, true, true)) {
                segment.MatID = lateralMatID;
                segment.Reference = null;
                continue;
              }
              if (!room.Contour.IsPointInside(segment.p2, true, true)) {
                segment.MatID = lateralMatID;
                segment.Reference = null;
                continue;
              }
              segment.Reference = room;
              if (segment.MatID > lateralMatID) break;
              if (prevSegment != null && prevSegment.Reference == room) {
                segment.MatID = prevSegment.MatID;
                break;
              }
              if (matCounter < Props.Materials.Count) {
                segment.MatID = matCounter;
                ++matCounter;
              }
              else {
                segment.SetInnerMat((Brivelin.CyAEC.Materials.AECMaterial)Props.Materials[lateralMatID]);
                ++matCounter;
              }
              break;
            }
          }
        }
      /// <summary>
      /// Removes inner MatIDs of specified rooms
      /// </summary>
      public void AdjustMatIDs(RoomList deletedRooms) {
        // A null or empty room list changes nothing, not even innerMatIDs.
        if (deletedRooms == null || deletedRooms.Count == 0) return;
        // innerMatIDs is refreshed from the segments first, so the Remove calls below act on
        // current IDs.
        SetInnerMatIDs();
        AECMaterialList deletedMatIDs = new AECMaterialList();
        // Only inside segments whose inner ID refers to a deleted room are reset to lateral. IDs
        // that lie beyond the material list are skipped, so they cannot index Props.Materials.
        foreach (WallSegment segment in wallSides[0].Segments) {
          if (!segment.IsInside) continue;
          if (segment.MatID <= lateralMatID) continue;
          if (!deletedRooms.Contains(segment.Reference as BRoom)) continue;

          if (segment.MatID >= Props.Materials.Count) continue;
          int index = deletedMatIDs.Add(Props.Materials[segment.MatID]);
          innerMatIDs.Remove(segment.MatID);
          segment.MatID = lateralMatID;
          segment.Reference = null;
        }
        foreach (WallSegment segment in wallSides[2].Segments) {
          if (!segment.IsInside) continue;
          if (segment.MatID <= lateralMatID) continue;
          if (!deletedRooms.Contains(segment.Reference as BRoom)) continue;
          if (segment.MatID >= Props.Materials.Count) continue;
          int index = deletedMatIDs.Add(Props.Materials[segment.MatID]);
          innerMatIDs.Remove(segment.MatID);
          segment.MatID = lateralMatID;
          segment.Reference = null;
        }
        // Each material's index is looked up again after every removal because the indices shift.
        // When three or fewer materials are left, nothing more is removed. A material that is no
        // longer in the list gives -1 and is skipped.
        foreach (AECMaterial mat in deletedMatIDs) {
          if (Props.Materials.Count <= 3) continue;
          int matID = Props.Materials.IndexOf(mat);
          if (matID < 0) continue;
          RemoveMaterial(matID);
          // Removing material matID moves every later material down one place, so segment IDs
          // above it are decremented. For example, if 4 is removed, then 5 and 6 become 4 and 5.
          for (int side = 0; side < 4; side += 2) {
            foreach (WallSegment segment in wallSides[side].Segments) {
              if (segment.MatID > matID)
                segment.MatID -= 1;
            }
          }
        }
        // recalc all the inside materials
        SetInnerSegmentMatIDs();
      }
      /// <summary>
      /// Collects the MatIDs of the non-lateral segments
      /// </summary>
      public void SetInnerMatIDs() {
        // Collects each distinct ID above lateralMatID in first-seen order, side 0 before side 2.
        // Unlike the other loops it does not test IsInside.
        innerMatIDs.Clear();
        foreach (WallSegment segment in wallSides[0].Segments) {
          if (segment.MatID <= lateralMatID) continue;
          if (innerMatIDs.Contains(segment.MatID)) continue;
          int index = innerMatIDs.Add(segment.MatID);
        }
        foreach (WallSegment segment in wallSides[2].Segments) {
          if (segment.MatID <= lateralMatID) continue;
          if (innerMatIDs.Contains(segment.MatID)) continue;
          innerMatIDs.Add(segment.MatID);
        }
      }
      /// <summary>
      /// Sets the thicknesses of the inner segments
      /// </summary>
      public void SetPanelingThickness() {
        // Every outside segment takes entry 0 of PanelingThickness, so that entry must exist.
        for (int side = 0; side < 4; side += 2) {
          foreach (WallSegment segment in wallSides[side].Segments) {
            if (segment.IsInside) continue;
            segment.PanelingThickness = (double)Props.PanelingThickness[0];
          }
        }
        // Inside segments take entries 1, 2, and so on, in side order. Missing entries are copies
        // of the previous one, and extra entries are trimmed. For example, [a,b] with three inside
        // segments becomes [a,b,b,b].
        int i = 1;
        for (int side = 0; side < 4; side += 2) {
          foreach (WallSegment segment in wallSides[side].Segments) {
            if (!segment.IsInside)
              continue;
            while (Props.PanelingThickness.Count <= i) {
              int index = Props.PanelingThickness.Add(Props.PanelingThickness[i - 1]);
            }
            segment.PanelingThickness = (double)Props.PanelingThickness[i];
            ++i;
          }
        }
        while (Props.PanelingThickness.Count > i) {
          Props.PanelingThickness.RemoveAt(Props.PanelingThickness.Count - 1);
        }
      }
      /// <summary>
      /// Sets the linepropertyes of the inner line
      /// </summary>
      public void SetWallFaceLineProps() {
        // Only resizes WallFaceLineProps to one entry plus one for each inside segment. New
        // entries copy the preceding entry, and entries past the end are removed.
        int i = 1;
        for (int side = 0; side < 4; side += 2) {
          foreach (WallSegment segment in wallSides[side].Segments) {
            if (segment.IsInside) {
              while (Props.WallFaceLineProps.Count <= i) {
                Props.WallFaceLineProps.Add(new LineProperties(Props.WallFaceLineProps[i - 1]));
              }
              ++i;
            }
          }
        }

        while (Props.WallFaceLineProps.Count > i) {
          Props.WallFaceLineProps.RemoveAt(Props.WallFaceLineProps.Count - 1);
        }
      }
      /// <summary>
      /// Corrects segment MatIDs for unassigned non-laterals
      /// </summary>
      public void CorrectSegMatIDs() {
        // On each side, a later segment that repeats an inner ID already seen on that side is
        // given the last material through SetInnerMat. The list is cleared between sides, so the
        // same ID may appear once on each side.
        ArrayList matIDs = new ArrayList();
        foreach (WallSegment segment in WallSides[0].Segments) {
          if (segment.MatID <= lateralMatID) continue;
          if (matIDs.Contains(segment.MatID)) {
            Brivelin.CyAEC.Materials.AECMaterial material = (Brivelin.CyAEC.Materials.AECMaterial)Props.Materials[Props.Materials.Count - 1];
            segment.SetInnerMat(material);
          }
          if (!matIDs.Contains(segment.MatID)) {
            int index = matIDs.Add(segment.MatID);
          }
        }
        matIDs.Clear();
        foreach (WallSegment segment in WallSides[2].Segments) {
          if (segment.MatID <= lateralMatID) continue;
          if (matIDs.Contains(segment.MatID)) {
            Brivelin.CyAEC.Materials.AECMaterial material = (Brivelin.CyAEC.Materials.AECMaterial)Props.Materials[Props.Materials.Count - 1];
            segment.SetInnerMat(material);
          }
          if (!matIDs.Contains(segment.MatID)) {
            int index = matIDs.Add(segment.MatID);
          }
        }
      }
      /// <summary>
      /// Corrects segment MatIDs 
      /// </summary>
      public void SetInnerSegmentMatIDs() {
        // Gathers every inner ID on both sides, including duplicates, and sorts them. The
        // renumbering loop below relies on this ascending order.
        ArrayList matIDs = new ArrayList();
        for (int side = 0; side < 4; side += 2) {
          foreach (WallSegment segment in WallSides[side].Segments) {
            if (segment.MatID <= lateralMatID) continue;
            matIDs.Add(segment.MatID);
          }
        }
        matIDs.Sort();
        ArrayList notUsedMatIDs = new ArrayList();
        // Indices from 3 up that no segment uses are collected. Their materials are removed by
        // reference afterwards, because removing by index would shift the indices still waiting to
        // be removed.
        for (int i = 3; i < Props.Materials.Count; ++i) {
          if (!matIDs.Contains(i))
            notUsedMatIDs.Add(i); // we take not used mat IDs
        }
        AECMaterialList notUsedmaterials = new AECMaterialList();
        for (int i = 0; i < notUsedMatIDs.Count; ++i) { // we collect not used AECMaterials
          notUsedmaterials.Add(Props.Materials[(int)notUsedMatIDs[i]]);
        }
        foreach (AECMaterial mat in notUsedmaterials) {
          RemoveMaterial(mat);
        }
        // Closes the gaps left by removed materials. currentMatID is the next free ID and matID
        // holds the ID most recently renumbered, so a repeat of that ID gets the same new value.
        // For example, sorted [3,5,5] becomes 3,4,4 when each lookup returns a segment still
        // holding the searched ID.
        int matID, currentMatID;
        matID = -1;
        currentMatID = 3;
        // mat IDs
        for (int i = 0; i < matIDs.Count; ++i) {
          WallSegment seg = FindSegmentByMaterial((int)matIDs[i]);
          if (seg == null)
            continue;
          if (seg.MatID > currentMatID) {
            matID = seg.MatID;
            // This expression reduces to currentMatID.
            seg.MatID = seg.MatID - (seg.MatID - currentMatID);
            currentMatID = seg.MatID + 1;
          }
          else if (seg.MatID == matID) {
            matID = seg.MatID;
            seg.MatID = currentMatID - 1;
          }
          else {
            currentMatID = currentMatID + 1;
          }
        }
        for (int side = 0; side < 4; side += 2) {
          foreach (WallSegment segment in WallSides[side].Segments) {
            // && binds before ||, so an inside segment still on a lateral ID gets the last
            // material, and so does any segment whose ID lies beyond the material list, whether
            // inside or not.
            if (segment.IsInside && segment.MatID <= lateralMatID || segment.MatID >= Props.Materials.Count) {
              Brivelin.CyAEC.Materials.AECMaterial material = (Brivelin.CyAEC.Materials.AECMaterial)Props.Materials[Props.Materials.Count - 1];
              segment.SetInnerMat(material);
            }
          }
        }
        
        // innerMatIDs is rebuilt last so that it holds the renumbered IDs.
        SetInnerMatIDs();
      }
      #endregion
      public void AddWallSideLine(WallSideNumInput wallside, bool withUpdate) {
        // With withUpdate the wall leaves the view manager before wallSideNumInput changes and is
        // inserted again afterwards.
        if (withUpdate) {
          objectDocument.ViewManRemove(this, true);
        }
        wallSideNumInput = wallside;
        if (withUpdate) {
          objectDocument.ViewManInsert(this, true);
        }
      }
      public void Reset(bool buildPrimalGeometry, bool resetMatIDs) {
        if (buildPrimalGeometry)
          BuildPrimalGeometry(false);

        // innerMatIDs is refreshed before ResetMatIDs so that its Remove calls find the IDs the
        // segments currently hold.
        SetInnerMatIDs();
        if (resetMatIDs)
          ResetMatIDs();
      }

      public void Reset() {
        Reset(true, true);
      }

      public void ResetMatIDs() {
        AECMaterialList deletedMatIDs = new AECMaterialList();
        // Every inner segment on sides 0 and 2 goes back to lateral, whatever its room. Segment
        // IDs need no shifting after the removals because each ID that was in range has been
        // reset, and IDs out of range are handled later by SetInnerSegmentMatIDs.
        foreach (WallSegment segment in wallSides[0].Segments) {
          if (segment.MatID <= lateralMatID) continue;
          if (segment.MatID >= Props.Materials.Count) continue;

          int index = deletedMatIDs.Add(Props.Materials[segment.MatID]);
          innerMatIDs.Remove(segment.MatID);
          segment.MatID = lateralMatID;
          segment.Reference = null;
        }

        foreach (WallSegment segment in wallSides[2].Segments) {
          if (segment.MatID >= Props.Materials.Count) continue;
          if (segment.MatID <= lateralMatID) continue;
          int index = deletedMatIDs.Add(Props.Materials[segment.MatID]);
          innerMatIDs.Remove(segment.MatID);
          segment.MatID = lateralMatID;
          segment.Reference = null;
        }

        foreach (AECMaterial mat in deletedMatIDs) {
          RemoveMaterial(mat);
        }
        // With every inner ID cleared, this removes the remaining unused materials from index 3 up
        // and gives the inside segments the last material that is left.
        SetInnerSegmentMatIDs();
      }

      public void BuildEdgesFromSegments(bool updateSolidGeometry) {
        // Points 0 and 1 come from the first and last segments of side 0, and points 2 and 3 come
        // from side 2. A side with no segments keeps its old points.
        for (int side = 0; side < 4; side += 2) {
          if (wallSides[side].Segments.Count > 0) {
            topViewEdgesIntersected[side].CopyValuesFrom(wallSides[side].Segments[0].p1);
            topViewEdgesIntersected[side + 1].CopyValuesFrom(
                wallSides[side].Segments[wallSides[side].Segments.Count - 1].p2);
          }
        }
        if (updateSolidGeometry)
          ConstructSolidGeometry();
      }
      #region Intersection
      public void AddToIntersectedWalls(BaseWall wall, IntersectionLocation location) {
        int index = -1;
        // An entry for the same wall GUID is replaced where it stands, so it keeps its position in
        // the list. A wall not yet listed is appended.
        foreach (IntersectionWall iw in intersectedWalls) {
          if (iw.WallGuid == wall.ObjectGuid) {
            index = intersectedWalls.IndexOf(iw);
            intersectedWalls.Remove(iw);
            break;
          }
        }
        if (index == -1) {
          intersectedWalls.Add(new IntersectionWall(wall, location));
        }
        else {
          intersectedWalls.Insert(index,
              new IntersectionWall(wall, location));
        }
      }
      public void RemoveFromIntersectedWalls(BaseWall wall) {
        IntersectionWall iw = null;
        // Only the first entry matching the wall's GUID is removed, and a wall that is not listed
        // is ignored.
        foreach (IntersectionWall intWall in intersectedWalls) {
          if (intWall.WallGuid == wall.ObjectGuid) {
            iw = intWall;
            break;
          }
        }
        if (iw != null) {
          intersectedWalls.Remove(iw);
        }
      }
      #endregion Intersection

      #region Fixed Intersection
      /// <summary>
      /// This method disconnects both ends if the given wall has a fixed intersection to this wall
      /// </summary>
      /// <param name="wall">
      /// BaseWall : wall that should be disconnected from this one
      /// </param>
      public void DisconnectFixedIntersection(BaseWall wall) {
        if (wall == null)
          return;
        // Each field is cleared before the call to the other wall, so the mutual calls stop once
        // neither wall points at the other.
        if (fixedIntersectedWallBeginning == wall) {
          fixedIntersectedWallBeginning = null;
          wall.DisconnectFixedIntersection(this);
        }
        if (fixedIntersectedWallEnd == wall) {
          fixedIntersectedWallEnd = null;
          wall.DisconnectFixedIntersection(this);
        }
      }
      /// <summary>
      /// This method disconnects one end (defined by the IntersectionLocation) from this wall
      /// </summary>
      /// <param name="loc">
      /// IntersectionLocation : Beginning or End 
      /// </param>
      public void DisconnectFixedIntersection(IntersectionLocation loc) {
        switch (loc) {
          case IntersectionLocation.Beginning:
            if (fixedIntersectedWallBeginning != null) {
              // The other wall's link back to this one is cleared at whichever end holds it, and
              // then this wall's own link is cleared. A null link does nothing.
              if (this == fixedIntersectedWallBeginning.FixedIntersectedWallBeginning)
                fixedIntersectedWallBeginning.FixedIntersectedWallBeginning = null;
              if (this == fixedIntersectedWallBeginning.FixedIntersectedWallEnd)
                fixedIntersectedWallBeginning.FixedIntersectedWallEnd = null;
              fixedIntersectedWallBeginning = null;
            }
            break;
          case IntersectionLocation.End:
            if (fixedIntersectedWallEnd != null) {
              if (this == fixedIntersectedWallEnd.FixedIntersectedWallBeginning)
                fixedIntersectedWallEnd.FixedIntersectedWallBeginning = null;
              if (this == fixedIntersectedWallEnd.FixedIntersectedWallEnd)
                fixedIntersectedWallEnd.FixedIntersectedWallEnd = null;
              fixedIntersectedWallEnd = null;
            }
            break;
        }
      }
      /// <summary>
      /// This method connects one end of this wall to the given end of another
      /// </summary>
      /// <param name="loc1">
      /// IntersectionLocation : Specify end of this wall to connect : beginning or end
      /// </param>
      /// <param name="wall">
      /// BaseWall : wall to connect to
      /// </param>
      /// <param name="loc2">
      /// IntersectionLocation : Specify end of the other wall to connect : beginning or end
      /// </param>
      public void ConnectFixedIntersection(IntersectionLocation loc1,
          BaseWall wall, IntersectionLocation loc2) {
        // Disconnecting loc1 first clears the previous partner's link back to this wall. The wall
        // argument must not be null, because it is dereferenced below.
        DisconnectFixedIntersection(loc1);
        switch (loc1) {
          case IntersectionLocation.Beginning:
            fixedIntersectedWallBeginning = wall;
            switch (loc2) {
              case IntersectionLocation.Beginning:
                wall.FixedIntersectedWallBeginning = this;
                break;
              case IntersectionLocation.End:
                wall.FixedIntersectedWallEnd = this;
                break;
            }
            break;
          case IntersectionLocation.End:
            fixedIntersectedWallEnd = wall;
            switch (loc2) {
              case IntersectionLocation.Beginning:
                wall.FixedIntersectedWallBeginning = this;
                break;
              case IntersectionLocation.End:
                wall.FixedIntersectedWallEnd = this;
                break;
            }
            break;
        }
      }
      /// <summary>
      /// This methode returns ' true' if the given wall has a fixed intersection
      /// with this wall
      /// </summary>
      /// <param name="wall">
      /// BaseWall : wall to check for fixed intersection
      /// </param>
      /// <returns>
      /// bool : ' true' if given wall has a fixed intersection with this wall
      /// </returns>
      public bool HasFixedIntersection(BaseWall wall) {
        if (wall == null)
          return false;
        if (fixedIntersectedWallBeginning == wall ||
            fixedIntersectedWallEnd == wall) {
          return true;
        }
        return false;
      }
      /// <summary>
      /// This method returns 'true' if this wall has a fixed intersection at the specified end
      /// </summary>
      /// <param name="beginning">
      /// bool : specifies the end where fixed intersection should be checked
      /// </param>
      /// <returns>
      /// bool : 'true' if the specified end has a fixed intersection
      /// </returns>
      public bool HasFixedIntersection(bool beginning) {
        if (beginning)
          return fixedIntersectedWallBeginning != null;
        return fixedIntersectedWallEnd != null;
      }
      /// <summary>
      /// This method returns 'true' if this wall has a fixed intersection either at its ends
      /// </summary>
      /// <returns>
      /// bool : 'true' if either end has a fixed intersection
      /// </returns>
      public bool HasFixedIntersection() {
        // True when either end has a fixed partner.
        return (HasFixedIntersection(true) || HasFixedIntersection(false));
      }
      #endregion Fixed Intersection
      public void ViewManRefresch() {
        // result starts as true, so view managers are enabled again also when DisableAllViewMans
        // throws. They stay disabled only when that call returns false.
        bool result = true;
        try {
          result = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.ElementsDependentUpon);
          // Removing and then reinserting the wall makes the view managers take it up again.
          this.Document.ViewManRemove(this, false);
          this.Document.ViewManInsert(this, false);
        }
        catch (Exception ex) {
          // The exception is logged at debug level with its stack trace and is not rethrown.
          Logging.Log(this, ex.StackTrace, LoggingType.Debug);
        }
        finally {
          if (result) {
            Document.EnableAllViewMans(true);
          }
        }
      }
  }
  #endregion BaseWall
}
