/*
 * Compares edited dialog data against the wall's current properties, rebuilds the hull solid from
 * the top-view outline, and propagates opening changes to adjacent rooms and walls. It also picks
 * opening solid materials by probing the wall-side segments, fills the anchor-point and
 * measure-line lists, finds or replaces segment materials, and builds the lateral-side solid. Most
 * methods read shared state: the outlines topViewEdges and topViewEdgesIntersected, the four
 * wallSides and their segments, innerPoly, centerLine, and the base height from transformation.
 * TestEditProperties sets the geometryChanged field through TestLayoutChanged. BuildupLateralSides
 * computes its four corner points with BuildupLateralSidesPolyInnerPt before it walks the sides.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using Brivelin.CyGUI.Base;

using Brivelin.CyCore;
using Brivelin.CyCatalog;
using Brivelin.CyCore.Editing;
using Brivelin.CyCore.Editing.AssignProperties;
using Brivelin.CyCore.Quantities;

using Brivelin.CyNcStruct;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.CySolid;

using Brivelin.MeltaBex.Public;

using Brivelin.CyAEC.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements
{
    // ----------------------------------
    //  
    // BaseWall
    // 
    // ----------------------------------
    
    public partial class BaseWall : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider,
                                                        IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider, ICustomTaskProvider, IResizableObject
    {
        // ----------------------------------
        //  TestLayoutChanged
        //  true when necessary to recalculate layout
        // ----------------------------------
        private bool TestLayoutChanged(System.Collections.IList dataList)
        {
            // A null or empty list has nothing to compare, so no layout change is reported.
            if (dataList == null || dataList.Count == 0)
                return false;

            // The first item is read as the wall property set; if it is some other type the cast
            // yields null and all wall checks are skipped. Numeric values use near-equality and
            // flags use exact equality, and the first difference found returns true.
            Wall.BaseWallProperties wallProps = dataList[0] as Wall.BaseWallProperties;
            if (wallProps != null)
            {
                if (!Util.NearEqual(wallProps.Thickness, Props.Thickness))
                    return true;
                if (wallProps.AutoHeight != Props.AutoHeight)
                    return true;
                if (!Util.NearEqual(wallProps.BearingDepth, Props.BearingDepth))
                    return true;
                if (!Util.NearEqual(wallProps.Height, Props.Height))
                    return true;
                if (!Util.NearEqual(wallProps.Length, Props.Length))
                    return true;
                if (wallProps.UseLayoutBearing != Props.UseLayoutBearing)
                    return true;
            }

            // The optional second item is read as layout properties, and only the layer count and
            // total thickness are compared. A change that keeps both, such as a different material
            // on one layer, does not count as a layout change.
            if (dataList.Count > 1)
            {
                Layer.BaseLayoutProperties layoutProps = dataList[1] as Layer.BaseLayoutProperties;
                if (layoutProps != null)
                {
                    if (layoutProps.Layers.Count != LayoutProps.Layers.Count)
                        return true;
                    if (!Util.NearEqual(layoutProps.Thickness, LayoutProps.Thickness))
                        return true;
                }
            }

            // Nothing geometric differs, including when neither item has the expected type.
            return false;
        }


        // ----------------------------------
        //  TestEditProperties
        // ----------------------------------
        bool TestEditProperties(System.Collections.IList dataList)
        {
            // The geometryChanged field is reset on every call so a value from an earlier edit
            // cannot survive; it is recomputed below only when the list is non-empty.
            geometryChanged = false;
            bool changed = false;

            if (dataList != null)
            {
                if (dataList.Count > 0)
                {
                    // Every item is expected to be a CyDialogData; the scan stops at the first one
                    // marked Changed.
                    for (int i = 0; i < dataList.Count; i++)
                    {
                        if((dataList[i] as CyDialogData).Changed)
                        {
                            changed = true;
                            break;
                        }
                    }
                    // This runs whether or not any item reported Changed, so geometryChanged and
                    // the returned flag are independent results.
                    geometryChanged = TestLayoutChanged(dataList);
                }
            }

            return changed;
        }  

        // ----------------------------------
        //  CreateHullSolid
        // ----------------------------------
        void CreateHullSolid()
        {
            // A zero length or non-positive height returns before disposal, so any previous
            // hullSolid is kept unchanged.
            if (Util.NearZero(Length) || Props.Height <= 0.0)
                return;

            // A centre line whose endpoints coincide also leaves the previous hull in place.
            if (Util.NearZero(centerLine.p1.GetDistanceTo(centerLine.p2)))
                return;

            // The old solid is disposed before it is replaced, so it must not be used after this
            // point.
            if (hullSolid != null)
                hullSolid.Dispose();

            hullSolid = new Solid();

            // The intersected outline is copied, and points closer than 0.001 to each other are
            // merged.
            Poly2 poly = new Poly2(topViewEdgesIntersected);
            poly.Points.RemoveDuplicates(0.001, true);
            // Collinear points are only thinned out while at least four points remain.
            if (poly.PointCount >= 4)
                poly.RemoveUnnecessaryPoints();

            // Three or fewer points means the cleaned intersected outline is too small, so the
            // plain topViewEdges outline is used instead. For example, a four-point outline with
            // two corners merged by the 0.001 tolerance falls back here.
            if (poly.PointCount <= 3)
            {
                poly.Points.Clear();
                poly.CopyValuesFrom(topViewEdges);
            }

            // The winding is forced to counterclockwise before sweeping. The profile sits at the
            // wall's base z and is swept straight up by Props.Height.
            poly.Winding = Util.WindingRule.CounterClockwise;

            // An invalid polygon leaves hullSolid as a new, empty Solid rather than null.
            if (poly.IsValid)
                hullSolid.Sweep(new Poly3(poly, transformation.Matrix.Origin.z), new Vector3(0.0, 0.0, Props.Height), -1, -1, -1);
        }

        // ----------------------------------
        // AdjustOpeningContour
        // ----------------------------------
        void AdjustOpeningContour()
        {
            // Each room segment that references a BRoom has its floor contour refitted to the
            // openings.
            IWallSegmentEnumerator e = GetRoomSegments().GetEnumerator();
            while (e.MoveNext())
            {
                Wall.WallSegment q = e.Current;
                if (q.Reference != null)
                {
                    Model.BRoom room = q.Reference as Model.BRoom;
                    if (room != null)
                    {
                        // The floor is taken out of the view manager before its contour changes
                        // and inserted again afterwards, so the views register the adjusted
                        // contour.
                        room.Floor.Document.ViewManRemove(room.Floor, false);
                        room.Floor.AdjustContourToOpenings(true, null);
                        room.Floor.Document.ViewManInsert(room.Floor, false);
                    }
                }
            }
        }

        // ----------------------------------
        // AdjustAdjacentWallContours
        // ----------------------------------
        void AdjustAdjacentWallContours(IAECElement opening, bool storyAbove, bool storyBelow)
        {
            if (!(opening is BaseOpening))
                return;

            BaseOpening op = opening as BaseOpening;

            if (!AECManager.OpeningOverlapsStory(op, this.Foil))    //  Opening is not intersecting the story. No rebuild it would not be effective.
                return;

            // Every wall the opening hits on the story above and the story below, as the flags
            // ask, is rebuilt; an empty list does nothing.
            BaseWallList wallList = new BaseWallList();
            if (storyAbove && GetWallsFromAdjacentStory(op, true, true) is BaseWallList above)
                wallList.AddRange(above);
            if (storyBelow && GetWallsFromAdjacentStory(op, false, true) is BaseWallList below)
                wallList.AddRange(below);

            // wallList is always created above, so only the empty case can return here.
            if (wallList == null || wallList.Count == 0)
                return;

            // Each collected wall is rebuilt in turn with the flag false.
            IBaseWallEnumerator ew = wallList.GetEnumerator();
            while (ew.MoveNext())
                ew.Current.Rebuild(false);
        }



        // ----------------------------------
        //  AdjustOpeningSolidMaterials
        // ----------------------------------
        void AdjustOpeningSolidMaterials(BaseOpening opening)
        {
            // The opening's origin is taken from its transformation. p2 and p3 are probe points
            // one wall thickness away along the opening's reference normal and its inverse, and
            // all three points are made 2D for the segment intersection tests.
            Vector3 point = opening.Transformation.ExtractTranslate();
            Vector2 p1 = new Vector2(point);
            Vector2 p2 = new Vector2(point + opening.RefNormal * Thickness);
            Vector2 p3 = new Vector2(point + opening.RefNormal.Inverted() * Thickness);

            // Both sides fall back to lateralMatID when no probe crosses a segment.
            int solidMatIndex1 = lateralMatID;
            int solidMatIndex2 = lateralMatID;

            Intersection2.LineIntersectionResult interSecRes;

            // For cutouts both probes are shortened to half the thickness along the normal and
            // made identical, so both sides test the same direction.
            if (opening is BaseCutOut)
            {
                double parMark = Thickness / 2;
                p2 = new Vector2(point + opening.RefNormal * parMark);
                p3 = p2;
            }

            // On side 0, the first segment crossed by the p1–p2 probe sets index1, or the first
            // crossed by the p1–p3 probe sets index2, and then the loop stops. At most one of the
            // two indices can therefore come from this side.
            IWallSegmentEnumerator e = wallSides[0].Segments.GetEnumerator();
            while (e.MoveNext())
            {
                Wall.WallSegment ws = e.Current;
                // Segments whose MatID lies beyond the materials list are skipped, since indexing
                // Props.Materials with them would fail.
                if (ws.MatID < Props.Materials.Count)
                {
                    interSecRes = Intersection2.IntersectionTwoLines(p1, p2, ws.p1, ws.p2);
                    if (interSecRes.Hit && interSecRes.Type == Intersection2.LineIntersectionType.Intersect)
                    {
                        solidMatIndex1 = Props.Materials[ws.MatID].VisuMaterialIndex;

                        break;
                    }

                    interSecRes = Intersection2.IntersectionTwoLines(p1, p3, ws.p1, ws.p2);
                    if (interSecRes.Hit && interSecRes.Type == Intersection2.LineIntersectionType.Intersect)
                    {
                        solidMatIndex2 = Props.Materials[ws.MatID].VisuMaterialIndex;

                        break;
                    }
                }
            }

            // Side 2 is probed the same way, and a hit here overwrites whichever index side 0 set.
            // For example, if side 0 sets index1 and side 2 then sets index2, both faces get their
            // own segment material.
            e = wallSides[2].Segments.GetEnumerator();
            while (e.MoveNext())
            {
                Wall.WallSegment ws = e.Current;
                if (ws.MatID < Props.Materials.Count)
                {
                    interSecRes = Intersection2.IntersectionTwoLines(p1, p2, ws.p1, ws.p2);
                    if (interSecRes.Hit && interSecRes.Type == Intersection2.LineIntersectionType.Intersect)
                    {
                        solidMatIndex1 = Props.Materials[ws.MatID].VisuMaterialIndex;
                        break;
                    }

                    interSecRes = Intersection2.IntersectionTwoLines(p1, p3, ws.p1, ws.p2);
                    if (interSecRes.Hit && interSecRes.Type == Intersection2.LineIntersectionType.Intersect)
                    {
                        solidMatIndex2 = Props.Materials[ws.MatID].VisuMaterialIndex;
                        break;
                    }
                }
            }

            // The pair is handed to the opening, which applies the two visualization indices to
            // its solid.
            opening.SetOpeningSolidMaterialIDs(solidMatIndex1, solidMatIndex2);
        }


        // ----------------------------------
        //  WriteAnchorPoints
        // ----------------------------------
        private bool WriteAnchorPoints()
        {
            double z = transformation.Matrix.Origin.z;

            // The list is cleared so repeated calls do not accumulate points.
            anchorPoints.Clear();

            // The bottom ring starts at anchorPointsStartIndex and wraps after index 3, so the
            // corners are rotated. For example, a start of 2 on a four-point outline gives the
            // order 2, 3, 0, 1.
            int k = anchorPointsStartIndex;
            for (int i = 0; i < topViewEdgesIntersected.PointCount; i++)
            {
                anchorPoints.Add(new Vector3(topViewEdgesIntersected[k], z));
                ++k; if (k > 3) k = 0;
            }

            // The top ring repeats the same rotated order one wall height above, so bottom point n
            // and top point n + PointCount share a corner.
            k = anchorPointsStartIndex;
            for (int i = 0; i < topViewEdgesIntersected.PointCount; i++)
            {
                anchorPoints.Add(new Vector3(topViewEdgesIntersected[k], z + Height));
                ++k; if (k > 3) k = 0;
            }

            // Centre-line endpoints follow, first at the base and then at the top.
            int i1 = anchorPoints.Add(new Vector3(centerLine.p1.x, centerLine.p1.y, z));
            anchorPoints.Add(new Vector3(centerLine.p2.x, centerLine.p2.y, z));

            int i2 = anchorPoints.Add(new Vector3(centerLine.p1.x, centerLine.p1.y, z + Height));
            anchorPoints.Add(new Vector3(centerLine.p2.x, centerLine.p2.y, z + Height));

            // Next come the midpoints of edge k to k+1 and of the edge two corners further on,
            // each at the base and the top. With a start of 2, these are the midpoints of edge 2–3
            // and then, after k wraps to 0, of edge 0–1.
            k = anchorPointsStartIndex;
            anchorPoints.Add(new Vector3(topViewEdgesIntersected[k].MidPoint(topViewEdgesIntersected[k + 1]), z));
            anchorPoints.Add(new Vector3(topViewEdgesIntersected[k].MidPoint(topViewEdgesIntersected[k + 1]), z + Height));
            k += 2;
            if (k >= 4) k = 0;
            int i3 = anchorPoints.Add(new Vector3(topViewEdgesIntersected[k].MidPoint(topViewEdgesIntersected[k + 1]), z));
            int i4 = anchorPoints.Add(new Vector3(topViewEdgesIntersected[k].MidPoint(topViewEdgesIntersected[k + 1]), z + Height));

            // These four points lie halfway between bottom ring point n and top ring point n,
            // which are the mid-height points of the vertical corner edges when the outline has
            // four points.
            anchorPoints.Add(anchorPoints[0].MidPoint(anchorPoints[4]));
            anchorPoints.Add(anchorPoints[1].MidPoint(anchorPoints[5]));
            int i5 = anchorPoints.Add(anchorPoints[2].MidPoint(anchorPoints[6]));
            int i6 = anchorPoints.Add(anchorPoints[3].MidPoint(anchorPoints[7]));

            return true;
        }

        // ----------------------------------
        //  WriteMeasureIntersectionLines
        // ----------------------------------
        private bool WriteMeasureIntersectionLines()
        {
            // Lines are written at the base height and at the top height.
            double z = transformation.Matrix.Origin.z;

            // The list is cleared first so each call rewrites the full set.
            measureIntersectionLines.Clear();

            Vector3 v1 = null, v2 = null;

            // Each non-empty side contributes one line at the base, running from the start of its
            // first segment to the end of its last segment. Sides without segments add nothing.
            for (int i = 0; i < 4; i++)
            {
                if (WallSides[i].Segments.Count == 0)
                    continue;
                v1 = new Vector3(WallSides[i].Segments[0].p1, z);
                v2 = new Vector3(WallSides[i].Segments[WallSides[i].Segments.Count - 1].p2, z);
                int i1 = measureIntersectionLines.Add(new Line3(v1, v2));
            }

            // The same side lines are repeated one wall height above the base.
            for (int i = 0; i < 4; i++)
            {
                if (WallSides[i].Segments.Count == 0)
                    continue;
                v1 = new Vector3(WallSides[i].Segments[0].p1, z + Height);
                v2 = new Vector3(WallSides[i].Segments[WallSides[i].Segments.Count - 1].p2, z + Height);
                int i1 = measureIntersectionLines.Add(new Line3(v1, v2));
            }

            // A vertical line is added at every outline corner. A four-point outline with four
            // non-empty sides gives 4 + 4 + 4 = 12 lines.
            for (int i = 0; i < topViewEdgesIntersected.PointCount; i++)
            {
                v1 = new Vector3(topViewEdgesIntersected[i], z);
                v2 = new Vector3(topViewEdgesIntersected[i], z + Height);

                measureIntersectionLines.Add(new Line3(v1, v2));
            }
            return true;
        }



        // ----------------------------------
        // GetWallSegmentFromMaterialID
        // ----------------------------------
        Wall.WallSegment GetWallSegmentFromMaterialID(int matID)
        {
            // Only sides 0 and 2 are searched, first side 0 and then side 2, and the first segment
            // carrying matID wins.
            IWallSegmentEnumerator e = wallSides[0].Segments.GetEnumerator();
            while (e.MoveNext())
            {
                Wall.WallSegment ws = e.Current;
                if (ws.MatID == matID)
                {
                    return ws;
                }
            }

            e = wallSides[2].Segments.GetEnumerator();
            while (e.MoveNext())
            {
                Wall.WallSegment ws = e.Current;
                if (ws.MatID == matID)
                {
                    return ws;
                }
            }

            // No segment on sides 0 or 2 uses this material.
            return null;
        }

        // ----------------------------------
        // GetWallSegmentFromPoly
        // ----------------------------------
        Wall.WallSegment GetWallSegmentFromPoly(Vector2 v)
        {
            // All four sides are searched in order, and the first segment on which v lies is
            // returned; null means v lies on none.
            for (int i = 0; i < 4; i++)
            {
                IWallSegmentEnumerator e = WallSides[i].Segments.GetEnumerator();
                while (e.MoveNext())
                {
                    Wall.WallSegment ws = e.Current;
                    if (v.OnLineSegment(ws.p1, ws.p2, true))
                    {
                        return ws;
                    }
                }
            }
            return null;
        }

        // ----------------------------------
        // ReplaceMaterialVisual
        // ----------------------------------
        void ReplaceMaterialVisual(IMaterial visuMat, bool copyValues, int matID, Transform3D transform)
        {
            // matID must be a valid index into Props.Materials, because it is not range-checked
            // here.
            IMaterial vm;

            // A non-negative visualization index means the material shares an entry in
            // visualizationMaterials. Otherwise the material's own VisuMaterial is edited.
            int matIndex = Props.Materials[matID].VisuMaterialIndex;
            if (matIndex >= 0)
                vm = visualizationMaterials[matIndex];
            else
                vm = Props.Materials[matID].VisuMaterial;

            if (vm == null)
                return;

            // With copyValues set, all values are copied from visuMat; without it, only the base
            // texture and the normal map are taken.
            if (copyValues)
                vm.CopyFrom(visuMat, false);
            else
            {
                vm.BaseTexture = visuMat.BaseTexture;
                vm.NormalMap = visuMat.NormalMap;
            }

            // The texture transform is indexed the same way as the material: by the visualization
            // index when there is one, otherwise by matID.
            if (transform != null)
            {
                if (matIndex >= 0)
                    Props.TextureTransformList[matIndex].CopyValuesFrom(transform);
                else
                    Props.TextureTransformList[matID].CopyValuesFrom(transform);
            }
        }

        // ----------------------------------
        //  ReplaceMaterial
        // ----------------------------------
        public void ReplaceMaterial(Brivelin.CyAEC.Materials.AECMaterial mat, int matID)
        {
            // Out-of-range IDs and materials without a visualization entry are ignored, so nothing
            // changes for them.
            if (matID >= Props.Materials.Count)
                return;

            int matIndex = Props.Materials[matID].VisuMaterialIndex;
            if (matIndex < 0)
                return;

            // After the shared visualization entry is removed, the indices of later entries shift.
            // That is why every material's index is reset and the list is rebuilt from
            // Props.Materials.
            Props.Materials[matID] = mat;
            visualizationMaterials.RemoveAt(matIndex);

            for (int i = 0; i < Props.Materials.Count; i++)
                Props.Materials[i].ResetVisuMaterialIndex();

            Props.Materials.UpdateVisuMaterials(visualizationMaterials);
        }


        /// <summary>
        /// Returns the first point within NearEqual tolerance of p, not the closest one by
        /// distance, and -1 when none matches.
        /// </summary>
        int FindNearestPolyPoint(Vector2 p, Poly2 poly)
        {
            for (int i = 0; i < poly.PointCount; i++)
            {
                if (p.NearEqual(poly.Points[i]))
                    return i;
            }

            return -1;
        }

        // ----------------------------------
        //  BuildupLateralSidesPolyInnerPt
        // ----------------------------------
        Vector2 BuildupLateralSidesPolyInnerPt(int side)
        {
            // Corners 0 and 1 are the ends of side 0 and corners 2 and 3 are the ends of side 2.
            // The default point is the outer end of that side's segments, or the outline corner
            // when the side has none. Any side value other than 0 to 3 leaves p null.
            Vector2 p = null;
            Vector2 dir = null;
            int innerPolyStartIndex = 0;

            switch (side)
            {
                case 0:
                    if (wallSides[0].Segments.Count > 0)
                        p = new Vector2(wallSides[0].Segments[0].p1);
                    else
                        p = new Vector2(topViewEdgesIntersected[0]);
                    innerPolyStartIndex = 1;
                    // dir points from outline corner 1 towards corner 0, and inner points are
                    // measured from corner 1.
                    dir = topViewEdgesIntersected[0].SubtractNormalized(topViewEdgesIntersected[1]);
                    break;
                case 1:
                    if (wallSides[0].Segments.Count > 0)
                        p = new Vector2(wallSides[0].Segments[wallSides[0].Segments.Count - 1].p2);
                    else
                        p = new Vector2(topViewEdgesIntersected[1]);
                    innerPolyStartIndex = 0;
                    // dir points from corner 0 towards corner 1, and inner points are measured
                    // from corner 0.
                    dir = topViewEdgesIntersected[1].SubtractNormalized(topViewEdgesIntersected[0]);
                    break;
                case 2:
                    if (wallSides[2].Segments.Count > 0)
                        p = new Vector2(wallSides[2].Segments[0].p1);
                    else
                        p = new Vector2(topViewEdgesIntersected[2]);
                    innerPolyStartIndex = 3;

                    // A three-point outline has no corner 3, so corner 2 is measured from corner 0
                    // along the direction from 0 to 2.
                    if (topViewEdgesIntersected.PointCount == 3)
                    {
                        innerPolyStartIndex = 0;
                        dir = topViewEdgesIntersected[2].SubtractNormalized(topViewEdgesIntersected[0]);
                    }
                    else
                        dir = topViewEdgesIntersected[2].SubtractNormalized(topViewEdgesIntersected[3]);
                    break;
                case 3:
                    if (wallSides[2].Segments.Count > 0)
                        p = new Vector2(wallSides[2].Segments[wallSides[2].Segments.Count - 1].p2);
                    else
                        p = new Vector2(topViewEdgesIntersected[3]);
                    innerPolyStartIndex = 2;

                    // For a three-point outline the direction runs from corner 2 towards corner 0
                    // instead of towards corner 3.
                    if (topViewEdgesIntersected.PointCount == 3)
                        dir = topViewEdgesIntersected[0].SubtractNormalized(topViewEdgesIntersected[2]);
                    else
                        dir = topViewEdgesIntersected[3].SubtractNormalized(topViewEdgesIntersected[2]);
                    break;
            }


            System.Collections.ArrayList innerPolyPoints = new System.Collections.ArrayList();
            bool retVal = false;
            // An inner-polygon point qualifies when its normalized direction from the reference
            // corner equals dir, meaning it lies on the ray along that outline edge. Matching
            // points are kept in innerPoly order.
            foreach (Vector2 v in innerPoly.Points)
            {
                if(v.SubtractNormalized(topViewEdgesIntersected[innerPolyStartIndex]).NearEqual(dir))
                {
                    retVal = true;
                    innerPolyPoints.Add(v);
                }
            }

            // When points were found, corners 0 and 2 take the first match and corners 1 and 3
            // take the last match in innerPoly order, replacing the default point.
            if (retVal)
            {
                switch (side)
                {
                    case 0:
                        if (p != null)
                            p.CopyValuesFrom((Vector2)innerPolyPoints[0]);
                        break;
                    case 1:
                        if (p != null)
                            p.CopyValuesFrom((Vector2)innerPolyPoints[innerPolyPoints.Count - 1]);
                        break;
                    case 2:
                        if (p != null)
                            p.CopyValuesFrom((Vector2)innerPolyPoints[0]);
                        break;
                    case 3:
                        if (p != null)
                            p.CopyValuesFrom((Vector2)innerPolyPoints[innerPolyPoints.Count - 1]);
                        break;
                }

            }

            return p;
        }



        // ----------------------------------
        //  BuildupLateralSides
        //  Build overlapping quader on the lateral sides of the wall.
        //  Face the inner poly then losing the bevels.
        // ----------------------------------
        bool BuildupLateralSides(Poly2 poly, bool createLayerVisuals)
        {
            // Each wall-side segment becomes a vertical quad from the base to the wall height.
            // Gaps between segments or at corners get extra quads, and sides without segments are
            // filled along innerPoly. The collected outline then yields the top and bottom faces,
            // and the closed solid is added to Solids only if it passes the integrity test.
            Wall.WallSegment ws;
            Solid solid = new Solid();

            // Gap quads are tagged with this index of -1 rather than a material's visualization
            // index.
            int vistualMatIndex = -1;

            Poly3List polyList = new Poly3List();

            // matIDs is kept parallel to polyList: every face added below is paired with exactly
            // one material entry, which the construction relies on.
            System.Collections.ArrayList matIDs = new System.Collections.ArrayList();

            // inner1Segments collects the start point of each face in order and becomes the
            // outline of the top and bottom faces.
            Poly2 inner1Segments = new Poly2();

            double polyHeight = transformation.Matrix.Origin.z;

            double elementLen = this.CenterLine.p1.GetDistanceTo(centerLine.p2);

            Poly3 polyInner = new Poly3(innerPoly);

            if (createLayerVisuals)
            {
                BaseLayer layer = LayoutProps.Layers[0];
            }

            Matrix34 texMat = Matrix34.FromTwoPoints(centerLine.p1, centerLine.p2);
            texMat.Invert();
            solid.TextureMatrixInverted = texMat;

            Vector2 p2 = null;

            // The four corner points are computed once. Side s runs from corner s to corner s+1,
            // and side 3 wraps back to corner 0.
            System.Collections.ArrayList innerPolyOverlappingsPoints = new System.Collections.ArrayList();
            innerPolyOverlappingsPoints.Add(BuildupLateralSidesPolyInnerPt(0));
            int i1 = innerPolyOverlappingsPoints.Add(BuildupLateralSidesPolyInnerPt(1));
            int i2 = innerPolyOverlappingsPoints.Add(BuildupLateralSidesPolyInnerPt(2));
            innerPolyOverlappingsPoints.Add(BuildupLateralSidesPolyInnerPt(3));

            // Counts how far along innerPoly earlier sides have reached; a side without segments
            // starts its walk of innerPoly at this offset.
            int startVertexCount = 0;

            for (int side = 0; side < 4; side++)
            {
                int vertexIdx = side;

                int next = side + 1;
                if (next > 3)
                    next = 0;

                if (wallSides[side].Segments.Count > 0)
                {
                    for (int k = 0; k < wallSides[side].Segments.Count; k++)
                    {
                        ws = wallSides[side].Segments[k];

                        Vector2 p1 = new Vector2(ws.p1);
                        Vector2 p2m = new Vector2(ws.p2);

                        bool beginChanged = false;
                        bool endChanged = false;
                        Vector2 newBegin1 = null;
                        Vector2 newBegin2 = null;
                        Vector2 newEnd1 = null;
                        Vector2 newEnd2 = null;

                        // The first segment's start is moved to the corner. If that would lengthen
                        // the segment, the start stays at ws.p1 and a gap quad from the corner to
                        // ws.p1 is queued instead. For example, with ws.p1 at 0.2, ws.p2 at 3.0
                        // and the corner at 0.0, 2.8 < 3.0 adds a gap from 0.0 to 0.2. A shorter
                        // result simply trims the segment to the corner.
                        if (k == 0)
                        {
                            p1.CopyValuesFrom((Vector2)innerPolyOverlappingsPoints[vertexIdx]);

                            double original = ws.p2.GetDistanceTo(ws.p1);
                            double calculated = ws.p2.GetDistanceTo(p1);
                            if (!Util.NearEqual(original, calculated))
                            {
                                if (original < calculated)
                                {
                                    newBegin1 = new Vector2(p1);
                                    newBegin2 = new Vector2(ws.p1);
                                    p1.CopyValuesFrom(ws.p1);
                                    beginChanged = true;
                                }
                            }
                        }
                        // The last segment's end is handled the same way, queuing a gap quad from
                        // ws.p2 to the corner whenever snapping to the corner would lengthen the
                        // segment.
                        if (k == wallSides[side].Segments.Count - 1)
                        {
                            p2m.CopyValuesFrom((Vector2)innerPolyOverlappingsPoints[next]);

                            double original = ws.p1.GetDistanceTo(ws.p2);
                            double calculated = ws.p1.GetDistanceTo(p2m);
                            if (!Util.NearEqual(original, calculated))
                            {
                                if (original < calculated)
                                {
                                    newEnd1 = new Vector2(ws.p2);
                                    newEnd2 = new Vector2(p2m);
                                    p2m.CopyValuesFrom(ws.p2);
                                    endChanged = true;
                                }
                            }
                        }

                        Poly3 buildupWallSegment;
                        // For later segments, a start that does not meet the previous face's end
                        // gets a gap quad bridging the two points.
                        if (!beginChanged)
                        {
                            if (k > 0)
                            {
                                if (p2 != null)
                                {
                                    if (!p1.NearEqual(p2))
                                    {
                                        newBegin1 = new Vector2(p2);
                                        newBegin2 = new Vector2(p1);
                                        beginChanged = true;
                                    }
                                }
                            }
                        }
                        if (beginChanged)
                        {
                            if (newBegin1 != null && newBegin2 != null)
                            {
                                // Gap quad corners run base start, base end, top end, top start,
                                // and the quad is closed.
                                buildupWallSegment = new Poly3();
                                int i3 = buildupWallSegment.Points.Add(new Vector3(newBegin1, polyHeight));
                                int i4 = buildupWallSegment.Points.Add(new Vector3(newBegin2, polyHeight));

                                int i5 = buildupWallSegment.Points.Add(new Vector3(newBegin2, polyHeight + Height));
                                int i6 = buildupWallSegment.Points.Add(new Vector3(newBegin1, polyHeight + Height));

                                buildupWallSegment.Closed = true;
                                int i7 = polyList.Add(buildupWallSegment);
                                int i8 = matIDs.Add(vistualMatIndex);

                                // Only the gap's start point joins the outline; its end point is
                                // added by the next face.
                                int i22 = inner1Segments.Points.Add(newBegin1);

                                p2 = newBegin2;

                                // A gap that is not parallel to the side's direction adds an extra
                                // corner to the outline, so the innerPoly offset advances by one.
                                bool horz = true;
                                Vector2 dr = newBegin2.SubtractNormalized(newBegin1);
                                for (int i = 0; i < 4; i++)
                                {
                                    if (!dr.NearEqual(wallSides[side].Direction) &&
                                        !dr.NearEqual(wallSides[side].Direction.Inverted()))
                                        continue;

                                    horz = false;
                                    break;
                                }

                                if (horz)
                                    startVertexCount++;

                            }
                        }

                        buildupWallSegment = new Poly3();
                        buildupWallSegment.Points.Add(new Vector3(p1, polyHeight));
                        int i9 = buildupWallSegment.Points.Add(new Vector3(p2m, polyHeight));
                        int i10 = buildupWallSegment.Points.Add(new Vector3(p2m, polyHeight + Height));
                        int i11 = buildupWallSegment.Points.Add(new Vector3(p1, polyHeight + Height));

                        buildupWallSegment.Closed = true;
                        int i12 = polyList.Add(buildupWallSegment);
                        // A MatID outside the materials list falls back to the visualization index
                        // of lateralMatID.
                        if (ws.MatID < Props.Materials.Count)
                        {
                            int i13 = matIDs.Add(Props.Materials[ws.MatID].VisuMaterialIndex);
                        }
                        else
                        {
                            int i13 = matIDs.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
                        }

                        // p2 tracks the end of the last face built, which the next gap test and
                        // the empty-side branch use.
                        p2 = p2m;

                        int i14 = inner1Segments.Points.Add(p1);

                        // The trailing gap leaves p2 at the corner, so the next side continues
                        // from there.
                        if (endChanged)
                        {
                            if (newEnd1 != null && newEnd2 != null)
                            {
                                buildupWallSegment = new Poly3();
                                int i15 = buildupWallSegment.Points.Add(new Vector3(newEnd1, polyHeight));
                                int i16 = buildupWallSegment.Points.Add(new Vector3(newEnd2, polyHeight));

                                int i17 = buildupWallSegment.Points.Add(new Vector3(newEnd2, polyHeight + Height));
                                int i18 = buildupWallSegment.Points.Add(new Vector3(newEnd1, polyHeight + Height));

                                buildupWallSegment.Closed = true;
                                int i19 = polyList.Add(buildupWallSegment);
                                int i20 = matIDs.Add(vistualMatIndex);

                                p2 = newEnd2;

                                int i21 = inner1Segments.Points.Add(newEnd1);
                            }
                        }

                    }
                    // Each side with segments advances the innerPoly offset by one.
                    startVertexCount++;
                }
                else
                {
                    // An empty side walks towards corner 2, or towards corner 0 when it is side 3.
                    Vector2 nextOverlappingInnerPoint = new Vector2((Vector2)innerPolyOverlappingsPoints[2]);
                    if (side == 3)
                        nextOverlappingInnerPoint.CopyValuesFrom((Vector2)innerPolyOverlappingsPoints[0]);

                    // Once the offset has consumed innerPoly, a single quad with the lateral
                    // material runs from the last end p2 to the outline corner that closes this
                    // side. Nothing is added when no face has been built yet, because p2 is still
                    // null.
                    if (startVertexCount >= innerPoly.PointCount)
                    {
                        Vector2 p2m = null;

                        if (p2 != null)
                        {
                            switch (side)
                            {
                                case 0:
                                    p2m = new Vector2(TopViewEdgesIntersected[1]);
                                    break;
                                case 1:
                                    p2m = new Vector2(TopViewEdgesIntersected[2]);
                                    break;
                                case 2:
                                    p2m = new Vector2(TopViewEdgesIntersected[3]);
                                    break;
                                case 3:
                                    p2m = new Vector2(TopViewEdgesIntersected[0]);
                                    break;
                            }

                            if (p2m != null)
                            {
                                Poly3 buildupWallSegment = new Poly3();
                                int i9 = buildupWallSegment.Points.Add(new Vector3(p2, polyHeight));
                                int i10 = buildupWallSegment.Points.Add(new Vector3(p2m, polyHeight));
                                int i11 = buildupWallSegment.Points.Add(new Vector3(p2m, polyHeight + Height));
                                int i12 = buildupWallSegment.Points.Add(new Vector3(p2, polyHeight + Height));

                                buildupWallSegment.Closed = true;
                                int i13 = polyList.Add(buildupWallSegment);
                                int i8 = matIDs.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
                                int i14 = inner1Segments.Points.Add(p2);

                                p2 = p2m;
                            }
                        }
                    }
                    else
                    {
                        // Otherwise innerPoly is walked edge by edge from the offset, adding one
                        // lateral-material quad per edge until the target corner point is reached.
                        // The walk also ends at the end of the polygon, and the offset is advanced
                        // so a later empty side continues from there.
                        int innerPolyOfs = startVertexCount;
                        while (!innerPoly.Points[innerPolyOfs].NearEqual(nextOverlappingInnerPoint))
                        {
                            int next2 = innerPolyOfs + 1;
                            if (next2 >= innerPoly.PointCount)
                                next2 = 0;

                            Poly3 buildupWallSegment = new Poly3();
                            int i9 = buildupWallSegment.Points.Add(new Vector3(innerPoly.Points[innerPolyOfs], polyHeight));
                            buildupWallSegment.Points.Add(new Vector3(innerPoly.Points[next2], polyHeight));
                            int i10 = buildupWallSegment.Points.Add(new Vector3(innerPoly.Points[next2], polyHeight + Height));
                            int i11 = buildupWallSegment.Points.Add(new Vector3(innerPoly.Points[innerPolyOfs], polyHeight + Height));

                            buildupWallSegment.Closed = true;
                            int i12 = polyList.Add(buildupWallSegment);
                            int i8 = matIDs.Add(Props.Materials[lateralMatID].VisuMaterialIndex);

                            inner1Segments.Points.Add(InnerPoly.Points[innerPolyOfs]);

                            p2 = innerPoly.Points[next2];

                            innerPolyOfs++;
                            if (innerPolyOfs >= innerPoly.PointCount)
                                break;

                            startVertexCount = innerPolyOfs;
                        }
                    }
                }
            }

            // The top face uses the collected outline. The winding is set to clockwise only after
            // the top copy is made, so only the bottom face is built from the clockwise outline.
            inner1Segments.Closed = true;
            int topPolyIndex = polyList.Add(new Poly3(inner1Segments, polyHeight + Height));
            matIDs.Add(topMatID);
            inner1Segments.Winding = Util.WindingRule.Clockwise;
            int bottomPolyIndex = polyList.Add(new Poly3(inner1Segments, polyHeight));
            int bottomMatIndex = matIDs.Add(bottomMatID);

            // The boxed ArrayList entries are copied into an int array; entry n is the material of
            // face n in polyList.
            int[] intIds = new int[matIDs.Count];
            matIDs.CopyTo(intIds);

            solid.Construct(polyList, intIds);

            // The texture matrix is derived from the centre-line endpoints.
            solid.TextureMatrixInverted = new Matrix34(centerLine.p1, centerLine.p2, true);

            // The first layer is used as the solid's tag and the first layout material as its
            // material info.
            if (LayoutProps != null)
            {
                if (LayoutProps.Layers.Count > 0)
                    solid.Tag = LayoutProps.Layers[0];
            }
            if (LayoutProps.Materials.Count > 0)
                solid.MaterialInfo = LayoutProps.Materials[0];

            // A solid that fails the integrity test is disposed and not added, and false is
            // returned so the caller knows no lateral solid was created.
            if (solid.IntegrityTest)
            {
                int i15 = Solids.Add(solid);
            }
            else
            {
                solid.Dispose();
                return false;
            }

            return true;
        }


    }
}
