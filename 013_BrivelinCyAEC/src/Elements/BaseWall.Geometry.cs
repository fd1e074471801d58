using System;
using System.Collections;

using Brivelin.CyAEC.Collections;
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
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements
{
    public partial class BaseWall : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider, IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider, ICustomTaskProvider, IResizableObject
    {
        public void CopyValuesTo(BaseWall destWall)
        {
            destWall.IntersectWithInserted = IntersectWithInserted;
            destWall.LayoutLocation = layoutLocation;
            destWall.LowerLevel = lowerLevel;
            destWall.UpperLevel = upperLevel;
            // The geometry is cloned so that later edits to the copy do not move this wall's
            // outline.
            destWall.CenterLine = (Line3)CenterLine.Clone();
            destWall.direction = (Vector3)Direction.Clone();
            destWall.topViewEdges = (Poly2)TopViewEdges.Clone();
            destWall.topViewEdgesIntersected = (Poly2)TopViewEdgesIntersected.Clone();
            destWall.innerPoly = (Poly2)innerPoly.Clone();
            destWall.wallSides = new WallSideArray(wallSides);
            destWall.wallSides.Owner = destWall;
            destWall.topMatID = topMatID;
            destWall.bottomMatID = bottomMatID;
            destWall.lateralMatID = lateralMatID;
            // The copy starts with an empty inner material list, while the list of intersected
            // walls is copied shallowly.
            destWall.innerMatIDs = new ArrayList();
            destWall.intersectedWalls = new ArrayList(intersectedWalls);

            // The roof sizing runs last, because it depends on the levels and the outline that
            // were copied above.
            destWall.DetermineSizeOfWallAboveRoof();
            destWall.SetHeightOfWallAboveRoof();
        }

        /// <summary>
        /// Subtracts all given <see cref="RoofSolid"/> objects from this <see cref="BaseWall"/> object.
        /// Typically, the RoofSolids belong to an adjacent <see cref="BRoof"/> object.
        /// </summary>
        /// <exception cref="BaseArgumentNullException"></exception>
        /// <remarks>The clip solids MUST be in the coordinate system of the wall.</remarks>
        public void ClipAgainstRoofSolids(Brivelin.CySolid.Collections.SolidCollList clipSolids)
        {
            // Null is rejected before anything is disposed, so a failed call leaves the existing
            // visualization and face cache untouched.
            if (clipSolids == null)
            {
                throw new BaseArgumentNullException("clipSolids");
            }
            // The visualization and the cached face polygons describe the unclipped solids, so
            // both are dropped before subtracting and get rebuilt from the clipped result.
            DisposeVisualizationObject(false);
            FacesPolys.Clear();

            SubtractSolids(clipSolids);

            // The inserted event is raised only when at least one roof solid was subtracted; an
            // empty list leaves the wall unchanged, so there is nothing to announce.
            if (clipSolids.Count > 0)
            {
                // raise insertation event to clip all associated roof boards (at the
                // moment we don't want relative objects to know of the cut !)
                FireBaseObjectModifiedEvent(BaseObjectEventDescription.Inserted, this, true);
            }
        }

        /// <summary>
        /// Returns faces of quads of wall solids which determine the (inner) wall layers.
        /// </summary>
        public Poly3ExList GetWallSideFacePolys(int wallSideIndex, int layerIndex,
                                                bool opposite, bool inPlane)
        {
            // An out-of-range layer returns null instead of an empty list, so callers must check
            // for null before iterating.
            if (layerIndex < 0 || layerIndex >= LayoutProps.Layers.Count)
            {
                return null;
            }

            // we construct a poly spanned by two start corners and two end corners of wallSide
            // in absolute coordinates, i.e. add the z-coordinates of this wall to the poly points.
            Poly3ExList polyList = new Poly3ExList();
            // The four corners are added in the order start bottom, end bottom, end top, start
            // top. That order fixes the direction of the plane normal below, and the opposite
            // plane is matched against the reverse of it.
            Poly3 poly = new Poly3();
            int s1 = poly.Points.Add(new Vector3(wallSides[wallSideIndex].Segments[0].p1, transformation.Matrix.Origin.z));
            int f1 = poly.Points.Add(new Vector3(wallSides[wallSideIndex].Segments[wallSides[wallSideIndex].Segments.Count - 1].p2, transformation.Matrix.Origin.z));
            int f2 = poly.Points.Add(new Vector3(wallSides[wallSideIndex].Segments[wallSides[wallSideIndex].Segments.Count - 1].p2, transformation.Matrix.Origin.z + Height));
            // The corners sit at absolute heights: the wall origin z and origin z plus Height. For
            // example, with origin z 3.0 and Height 2.5 the top edge lies at 5.5.
            int s2 = poly.Points.Add(new Vector3(wallSides[wallSideIndex].Segments[0].p1, transformation.Matrix.Origin.z + Height));

            Plane plane = poly.GetPolygonPlane();

            Plane oppositePlane = new Plane(plane);
            oppositePlane.Normal.Invert();

            // The solids are built on demand so the face search below always has geometry to work
            // on.
            if (Solids == null || Solids.Count == 0) Rebuild(false);

            // The face cache is filled only while it is empty. Any code that changes the solids
            // must clear it, or stale faces will be matched here.
            if (solidFacePolys.Count == 0)
            {
                foreach (Solid solid in Solids)
                {
                    solidFacePolys.AddRange(solid.FacesPolys());
                }
            }

            // Only the faces of the requested layer's solid are tested, so a layer index maps
            // directly to an index in Solids.
            Poly3ExList innerPolys = new Poly3ExList();
            innerPolys.AddRange(Solids[layerIndex].FacesPolys());

            foreach (Poly3Ex solidPoly in innerPolys)
            {
                if (solidPoly.ContourCount > 0)
                {
                    // pick first contour
                    Plane contourPlane = solidPoly.Contours[0].GetPolygonPlane();
                    if (contourPlane != null)
                    {
                        // The distance is measured from the first corner, which lies in the side
                        // plane, so a distance of zero means the face lies in the same plane as
                        // the side.
                        double distance = contourPlane.GetDistance(poly.Points[0]);

                        if (opposite)
                        {
                            // Without inPlane, every face of the layer that is parallel to the
                            // side and faces the same way is accepted, whatever its offset. With
                            // inPlane, only faces in the side plane itself are accepted.
                            if (contourPlane.Normal.NearEqual(oppositePlane.Normal) && ((inPlane && Util.NearZero(distance)) || !inPlane))
                            {
                                polyList.Add(solidPoly);
                            }
                        }
                        else
                        {
                            if (contourPlane.Normal.NearEqual(plane.Normal) && ((inPlane && Util.NearZero(distance)) || !inPlane))
                            {
                                polyList.Add(solidPoly);
                            }
                        }
                    }
                }
            }
            return polyList;
        }


        public Poly3ExList GetWallSideFacePolys(int wallSideIndex, int layerIndex,
                                                bool opposite)
        {
            // This overload accepts parallel faces at any offset, not only faces in the side
            // plane.
            return GetWallSideFacePolys(wallSideIndex, layerIndex, opposite, false);
        }

        /// <summary>
        /// Returns face poly of a whole wall layer of one wall side's segment.
        /// </summary>
        /// <param name="insideHeight">if true the bottom edge of the poly is raised by the
        /// floor height preset of the containing story</param>
        public Poly3Ex GetWallSegmentFacePoly(WallSegment segment, bool insideHeight)
        {
            if (segment == null)
            {
                throw new BaseArgumentNullException("segment");
            }

            // we construct a poly spanned by two start corners and two end corners of wallSide
            // in absolute coordinates, i.e. add the z-coordinates of this wall to the poly points.
            Poly3 poly = new Poly3();
            // The same corner order as in GetWallSideFacePolys is used, so the normal points the
            // same way for a segment as for its whole side.
            int s1 = poly.Points.Add(new Vector3(segment.p1, transformation.Matrix.Origin.z));
            int f1 = poly.Points.Add(new Vector3(segment.p2, transformation.Matrix.Origin.z));
            int f2 = poly.Points.Add(new Vector3(segment.p2, transformation.Matrix.Origin.z + Height));
            int s2 = poly.Points.Add(new Vector3(segment.p1, transformation.Matrix.Origin.z + Height));

            Plane plane = poly.GetPolygonPlane();

            if (Solids == null || Solids.Count == 0) Rebuild(false);

            if (solidFacePolys.Count == 0)
            {
                foreach (Solid solid in Solids)
                {
                    solidFacePolys.AddRange(solid.FacesPolys());
                }
            }

            // This searches the faces of all layers, not just one. A face is accepted only if it
            // is parallel to the segment plane and its outer contour contains both bottom corners
            // of the segment.
            foreach (Poly3Ex solidPoly in solidFacePolys)
            {
                if (solidPoly.ContourCount > 0)
                {
                    // pick first contour
                    Plane contourPlane = solidPoly.Contours[0].GetPolygonPlane();
                    if (contourPlane != null)
                    {
                        if (contourPlane.Normal.NearEqual(plane.Normal))
                        {
                            if (solidPoly.Contours[0].IsPointOfPoly(poly.Points[0], true))
                            {
                                if (solidPoly.Contours[0].IsPointOfPoly(poly.Points[1], true))
                                {
                                    // A copy is returned so that raising the bottom edge never
                                    // changes the cached solid faces.
                                    Poly3Ex temp = new Poly3Ex(solidPoly);
                                    if (insideHeight)
                                    {
                                        // raise the two bottom points by the floor height preset of the story
                                        int laterI = -1, otherI = -1;
                                        // This looks for two adjacent contour points at the wall
                                        // base height. At the last index the neighbour is checked
                                        // backwards, because the forward neighbour would wrap
                                        // around to index 0.
                                        for (int i = 0; i < temp.Contours[0].PointCount; i++)
                                        {
                                            if (Util.NearEqual(temp.Contours[0].Points[i].z, transformation.Matrix.Origin.z))
                                            {
                                                laterI = i;
                                                if (i + 1 < temp.Contours[0].PointCount)
                                                {
                                                    if (Util.NearEqual(temp.Contours[0].Points[i + 1].z, transformation.Matrix.Origin.z))
                                                    {
                                                        otherI = i + 1;
                                                    }
                                                }
                                                else
                                                {
                                                    if (Util.NearEqual(temp.Contours[0].Points[i - 1].z, transformation.Matrix.Origin.z))
                                                    {
                                                        otherI = i - 1;
                                                    }
                                                }
                                            }
                                            if (laterI >= 0 && otherI >= 0) break;
                                        }
                                        // The bottom edge is raised only if such a pair was found.
                                        // Otherwise the face is returned at full height.
                                        if (laterI >= 0 && otherI >= 0)
                                        {
                                            // For example, with a base at z 0.0 and a floor height
                                            // preset of 0.12, both bottom points move to 0.12 and
                                            // the measured area shrinks by segment length times
                                            // 0.12.
                                            temp.Contours[0].Points[laterI].z += ParentStory.Props.FloorHeightPreset;
                                            temp.Contours[0].Points[otherI].z += ParentStory.Props.FloorHeightPreset;
                                        }
                                    }
                                    return temp;
                                }
                            }
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the area of one wall side, all holes can be optionally be subtracted.
        /// </summary>
        public double GetWallSideArea(int wallSideIndex, bool subtractHoles)
        {
            double area = 0;

            // Only the two long sides 0 and 2 are measured; the end faces 1 and 3 always yield 0.
            // Side 0 belongs to the first layer and side 2 to the last, because those are the
            // layers that form the outer faces.
            if (wallSideIndex == 0 || wallSideIndex == 2)
            {
                int layerIndex = 0;
                if (wallSideIndex == 2)
                {
                    layerIndex = LayoutProps.Layers.Count - 1;
                }
                Poly3ExList polyList = GetWallSideFacePolys(wallSideIndex, layerIndex, false);
                if (polyList == null) return area;
                foreach (Poly3Ex poly in polyList)
                {
                    if (poly.ContourCount > 0)
                    {
                        // Poly3Ex.Area accounts for the hole contours, while the outer contour
                        // alone gives the gross area that includes openings.
                        if (subtractHoles)
                        {
                            area += poly.Area;
                        }
                        else
                        {
                            // only the outer contour
                            area += poly.Contours[0].Area;
                        }
                    }
                }
            }
            return area;
        }

        /// <summary>
        /// Returns the area of one wall segment, all holes can be optionally be subtracted.
        /// </summary>
        public double GetWallSegmentArea(WallSegment segment, bool subtractHoles, bool insideHeight)
        {
            // A segment with no matching face yields 0 rather than an error.
            Poly3Ex poly = GetWallSegmentFacePoly(segment, insideHeight);
            if (poly != null)
            {
                if (poly.ContourCount > 0)
                {
                    if (subtractHoles)
                    {
                        return poly.Area;
                    }
                    else
                    {
                        // only the outer contour
                        return poly.Contours[0].Area;
                    }
                }
            }
            return 0;
        }

        /// <summary>
        /// Sets the visuals of a layer to visible/nonvisible
        /// </summary>
        public void SetLayerVisible(int layerIndex, bool visible)
        {
            // An index past the end is ignored. A layer's Visible flag changes only when a scene
            // node tagged with that layer exists, so the flag and the node stay in step.
            if (LayoutProps == null || LayoutProps.Layers.Count == 0) return;
            if (layerIndex >= LayoutProps.Layers.Count) return;
            BaseLayer layer = LayoutProps.Layers[layerIndex];
            if (layer == null) return;

            // find visualization node
            ISceneNode wallNode = GetVisualizationObject();
            for (int i = 0; i < wallNode.ChildCount; i++)
            {
                ISceneNode child = wallNode.GetChild(i);
                if (child.Tag != null)
                {
                    if (child.Tag is BaseLayer)
                    {
                        BaseLayer childLayer = child.Tag as BaseLayer;
                        if (childLayer != null && childLayer == layer)
                        {
                            layer.Visible = visible;
                            child.Visible = visible;
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Construction of the 3D-geometry of one layer.
        /// </summary>
        public virtual void BuildSolid(Poly2 poly, int layerIndex)
        {
            // A single-layer wall is also looked up under the whole-wall cache key before the
            // per-layer key.
            if (LayoutProps.Layers.Count == 1)
            {
                if (IsInMaterialCache(poly, true)) return;
            }
            if (IsInMaterialCache(poly, layerIndex)) return;

            double heightWithOffset = transformation.Matrix.Origin.z + Height;
            // base solids' origin is in lower left corner
            double zPosition = transformation.Matrix.Origin.z;

            Solid s = new Solid();

            // sideEdges
            Poly3List polyList = new Poly3List();

            // sides of model
            ArrayList materialIDs = new ArrayList();

            // Each outline edge becomes one vertical quad. The last edge wraps back to point 0, so
            // the outline is treated as closed even when it is not flagged as closed.
            for (int p = 0; p < poly.PointCount; p++)
            {
                int nextP = p + 1;
                if (nextP >= poly.PointCount) nextP = 0;

                // lateral sides
                Poly3 lateral = new Poly3();
                int p1 = lateral.Points.Add(new Vector3(poly.Points[p], zPosition));
                int p2 = lateral.Points.Add(new Vector3(poly.Points[nextP], zPosition));
                int p3 = lateral.Points.Add(new Vector3(poly.Points[nextP], heightWithOffset));
                int p4 = lateral.Points.Add(new Vector3(poly.Points[p], heightWithOffset));
                int r1 = polyList.Add(lateral);
                // Entries in materialIDs are added in the same order as the polygons in polyList,
                // because Construct pairs them by index. Lateral faces take the visual index of
                // the lateral material, while top and bottom take their IDs directly.
                int r2 = materialIDs.Add(Props.Materials[lateralMatID].VisuMaterialIndex);
            }

            // upper side
            int r3 = polyList.Add(new Poly3(poly, heightWithOffset));
            int r4 = materialIDs.Add(topMatID);
            // lower side - must have inverted normal
            poly.Winding = Util.WindingRule.UsingWindingRule;
            int r5 = polyList.Add(new Poly3(poly, zPosition));
            materialIDs.Add(bottomMatID);

            // construct Solid from polyList
            int[] materialArray = new int[materialIDs.Count];
            materialIDs.CopyTo(materialArray);
            s.Construct(polyList, materialArray);

            // store transformation to system of centerLine to solids
            s.TextureMatrixInverted = new Matrix34(CenterLine.p1, CenterLine.p2, true);
            // The solid is tagged with its layer; SetLayerVisible finds scene nodes through this
            // tag.
            s.Tag = LayoutProps.Layers[layerIndex];
            if (LayoutProps.Materials.Count > layerIndex)
            {
                s.MaterialInfo = LayoutProps.Materials[layerIndex];
            }
            AddToMaterialCache(poly, layerIndex, s);
            // Solids are appended in the order of the calls, so layer indexes match only when the
            // layers are built in order starting from 0.
            Solids.Add(s);
        }

        public int AddMaterial(Brivelin.CyAEC.Materials.AECMaterial newMat)
        {
            if (newMat == null)
            {
                throw new BaseArgumentNullException("newMat");
            }

            // set new material
            newMat.ResetVisuMaterialIndex();
            Props.Materials.Add(newMat);
            Props.Materials.CloneOrInstantiateVisuMaterials();
            Props.Materials.UpdateVisuMaterials(visualizationMaterials);

            // set new texture transform
            int index = Props.Materials.Count;
            if (Props.TextureTransformList.Count > 0)
            {
                if (Props.TextureTransformList.Count >= index)
                {
                    // copy values of existing transform list item
                    Props.TextureTransformList[index - 1].CopyValuesFrom(Props.TextureTransformList[index - 1]);
                }
                else
                {
                    // copy values of last item of list
                    int r1 = Props.TextureTransformList.Add(new Transform3D(Props.TextureTransformList[Props.TextureTransformList.Count - 1]));
                }
            }
            else
            {
                // With no transforms at all, a default transform is added for the new material.
                int r1 = Props.TextureTransformList.Add(new Transform3D());
            }
            // The returned value is the index of the added material, which is the last one in the
            // list.
            return Props.Materials.Count - 1;
        }

        public void ExchangeMaterial(int matID, Brivelin.CyAEC.Materials.AECMaterial newMat)
        {
            // A negative ID is ignored silently, while a null material is rejected.
            if (matID < 0)
            {
                return;
            }

            if (newMat == null)
            {
                throw new BaseArgumentNullException("newMat");
            }

            // makes visu material unique - has been instantiated in case of the default case
            // of a clone operation
            newMat.CloneVisuMaterial();
            newMat.UpdateVisuMaterials(visualizationMaterials);
            Props.Materials[matID] = newMat;
        }

        public void RemoveMaterial(Brivelin.CyAEC.Materials.AECMaterial mat)
        {
            int index = Props.Materials.IndexOf(mat);
            if (index >= 0)
            {
                RemoveMaterial(index);
            }
        }

        public void RemoveMaterial(int id)
        {
            if (id < 0 || id >= Props.Materials.Count)
            {
                return;
            }

            // The visual index is read before the removal, because the entry is gone afterwards.
            int realid = Props.Materials[id].VisuMaterialIndex;

            Props.Materials.RemoveAt(id);
            // remove texture transform
            if (id < Props.TextureTransformList.Count)
            {
                Props.TextureTransformList.RemoveAt(id);
            }

            // If the material had a visual index, that visual material is removed. Otherwise the
            // material index is used, on the assumption that both lists share the same order.
            if (realid >= 0)
            {
                visualizationMaterials.RemoveAt(realid);
            }
            else if (id < visualizationMaterials.Count)
            {
                visualizationMaterials.RemoveAt(id);
            }

            // Every material after the removed one has shifted down by one, so their visual
            // indexes are reset and then reassigned by UpdateVisuMaterials.
            for (int i = id; i < Props.Materials.Count; i++)
            {
                Props.Materials[i].ResetVisuMaterialIndex();
            }
            Props.Materials.UpdateVisuMaterials(visualizationMaterials);
        }

        public override void OnNewStoryInserted(BStory story, double offset)
        {
            base.OnNewStoryInserted(story, offset);
            ConstructSolidGeometry();
        }

        /// <summary>
        /// UnderBeam walls ignore foil level changes entirely. UpstandBeam walls pass the change
        /// only to the base class and keep their height.
        /// </summary>
        public override void OnFoilLevelChanged(BStory story, double offset)
        {
            // continue only when neither WallType.UnderBeam nor WallType.UpstandBeam
            if (Props.WallType != WallType.UnderBeam)
            {
                if (Props.WallType != WallType.UpstandBeam)
                {
                    base.OnFoilLevelChanged(story, offset);
                    if (Props.AutoHeight)
                    {
                        // An offset at or beyond the story height switches AutoHeight off and
                        // keeps the current height. For example, with Height 2.5 and lowerLevel
                        // 0.3, upperLevel becomes 2.8.
                        if (offset >= story.Height)
                        {
                            Props.AutoHeight = false;
                            upperLevel = lowerLevel + Height;
                        }
                        else
                        {
                            // NOTE : When a story is changed, the walls are not changed
                            // when the wall is in a single story. When this wall is copied three-dimensionally 
                            // in the following story, the copy will not be correct. Therefore walls will be  
                            // changed when story changes, as far as AutoHeight is true.
                            upperLevel = story.Level + story.Height;
                        }
                    }
                    else
                    {
                        upperLevel = lowerLevel + Height;
                    }
                    // Height is always derived from the two levels, so the levels must be set
                    // first.
                    Height = upperLevel - lowerLevel;
                    ConstructSolidGeometry();
                    return;
                }
            }

            if (Props.WallType == WallType.UpstandBeam)
            {
                base.OnFoilLevelChanged(story, offset);
            }
        }

        public override void OnStoryLevelChanged(BStory story, double offset)
        {
            base.OnStoryLevelChanged(story, offset);
        }

        public override void OnStoryHeightChanged(BStory story, double offset)
        {
            base.OnStoryHeightChanged(story, offset);

            if (Props.WallType != WallType.UnderBeam)
            {
                if (Props.WallType != WallType.UpstandBeam)
                {
                    if (Props.AutoHeight)
                    {
                        // The top follows the change in story height, while the bottom stays where
                        // it is. For example, with upperLevel 2.5, lowerLevel 0.0 and offset 0.2,
                        // the new Height is 2.7.
                        upperLevel += offset;
                        Height = upperLevel - lowerLevel;
                        ConstructSolidGeometry();
                    }
                }
            }
        }

        /// <summary>
        /// Subtracts all given <see cref="CeilingSolid"/> objects from this <see cref="BaseWall"/> object.
        /// Typically, the RoofSolids belong to an adjacent <see cref="BCeiling"/> object.
        /// </summary>
        /// <exception cref="BaseArgumentNullException"></exception>
        /// <remarks>The clip solids MUST be in the coordinate system of the wall.</remarks>
        public void ClipAgainstCeiling(SolidCollList ceilingSolids)
        {
            if (ceilingSolids == null)
            {
                throw new BaseArgumentNullException("ceilingSolids");
            }

            // The solids must exist before an empty ceiling list returns early, so the wall is
            // always built after this call.
            if (Solids == null || Solids.Count == 0) Rebuild(false);
            if (ceilingSolids.Count == 0) return;

            DisposeVisualizationObject(false);
            FacesPolys.Clear();

            // clip normal or load bearing layer only (sign is true or contained in layer collection)
            bool clipLayout = false;
            // Layer-selective clipping applies only when UseLayoutBearing is set and at least one
            // layer is load bearing; otherwise every layer is clipped.
            if (Props.UseLayoutBearing)
            {
                for (int i = 0; i < LayoutProps.Layers.Count; i++)
                {
                    if (LayoutProps.Layers[i].LoadBearing)
                    {
                        clipLayout = true;
                    }
                }
            }

            // An inner wall is clipped across all its layers even when it has load-bearing layers.
            if (IsInnerWall() || !clipLayout)
            {
                // clip all solids
                foreach (Solid solid in Solids)
                {
                    foreach (Solid ceilingSolid in ceilingSolids)
                    {
                        // A failed difference skips only that one pair of solids, so the remaining
                        // ceiling solids are still subtracted. Only non-BaseException errors are
                        // logged.
                        try
                        {
                            // subtract the cloned ceiling solid to avoid specialized differencing depending
                            // on the order of the operands
                            solid.Difference((Solid)ceilingSolid.Clone());
                        }
                        catch (BaseException)
                        {
                        }
                        catch (Exception ex)
                        {
                            Logging.Log(null, "BWall_ClipCeiling", ex.Message, LoggingType.ExceptionCaught);
                        }
                    }
                }
            }
            else
            {
                // clip specific solids only
                for (int i = 0; i < LayoutProps.Layers.Count; i++)
                {
                    // There may be fewer solids than layers, so the loop stops at the last
                    // existing solid.
                    if (Solids.Count - 1 < i) break;
                    if (LayoutProps.Layers[i].LoadBearing)
                    {
                        foreach (Solid ceilingSolid in ceilingSolids)
                        {
                            try
                            {
                                // subtract the cloned ceiling solid to avoid specialized differencing depending
                                // on the order of the operands
                                Solids[i].Difference((Solid)ceilingSolid.Clone());
                            }
                            catch (BaseException)
                            {
                            }
                            catch (Exception ex)
                            {
                                Logging.Log(null, "BWall_ClipCeiling", ex.Message, LoggingType.ExceptionCaught);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns true, if the wall is build like a room wall, false otherwise.
        /// </summary>
        public bool IsRoomWall()
        {
            // All four sides are checked, including the end faces 1 and 3.
            for (int i = 0; i < 4; i++)
            {
                foreach (WallSegment segment in wallSides[i].Segments)
                {
                    if (segment.Reference != null)
                    {
                        if (segment.Reference is BRoom)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns true, if at least one side of the wall is outside, false otherwise.
        /// </summary>
        public bool IsOuterWall()
        {
            // Only the long sides 0 and 2 are checked.
            for (int i = 0; i < 4; i += 2)
            {
                foreach (WallSegment segment in WallSides[i].Segments)
                {
                    if (segment.IsInside == false)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns true, if all sides of the wall 
        /// are outside, false else.
        /// </summary>
        public bool IsCompleteOutside()
        {
            bool inner = false;
            // With no wall sides, the wall counts as completely outside.
            if (wallSides != null)
            {
                for (int i = 0; i < 4; i++)
                {
                    foreach (WallSegment segment in WallSides[i].Segments)
                    {
                        if (segment.IsInside)
                        {
                            inner = true;
                            break;
                        }
                    }
                    if (inner)
                        break;
                }
            }
            return !inner;
        }

        /// <summary>
        /// Returns true, if the wall is an inner wall and all segments of both long sides
        /// reference the given room, false otherwise.
        /// </summary>
        public bool IsCompleteInsideRoom(BRoom room)
        {
            if (!IsInnerWall()) return false;
            foreach (WallSegment s1 in wallSides[0].Segments)
            {
                // Rooms are compared by ObjectGuid, not by reference. Every segment of both long
                // sides must have a reference.
                if (s1.Reference.ObjectGuid != room.ObjectGuid)
                {
                    return false;
                }
            }
            foreach (WallSegment s2 in wallSides[2].Segments)
            {
                if (s2.Reference.ObjectGuid != room.ObjectGuid)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Returns true, if at least one segment of the wall limits 
        /// a room, false otherwise. 
        /// </summary>
        /// <remarks>
        /// This is true, if a segment is inside and a reference object exists.
        /// </remarks>
        public bool IsLimitingRoom()
        {
            for (int i = 0; i < 4; i++)
            {
                foreach (WallSegment segment in WallSides[i].Segments)
                {
                    if (segment.IsInside)
                    {
                        if (segment.Reference != null)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns true, if all segments of the two long wall sides are inside,
        /// false otherwise.
        /// </summary>
        public bool IsInnerWall()
        {
            bool allInside = true;

            // inner wall means wall sides a and c are inside
            for (int i = 0; i < 4; i += 2)
            {
                foreach (WallSegment segment in wallSides[i].Segments)
                {
                    if (segment.IsInside == false)
                    {
                        allInside = false;
                        break;
                    }
                }
            }
            return allInside;
        }

        /// <summary>
        /// Checks whether the wall is inside at its beginning ('beginning') or at its end ('not beginning').
        /// Only two opposite sides are examined.
        /// </summary>
        public bool IsInnerWall(bool beginning)
        {
            bool inner = false;
            // If either long side has no segments, the result is false.
            if (wallSides[0].Segments.Count > 0 && wallSides[2].Segments.Count > 0)
            {
                if (beginning)
                {
                    // check last for reverse segments
                    WallSegment segment1 = WallSides[0].Segments[0];
                    // Side 2 runs in the reverse direction, so its last segment is the one at the
                    // wall start.
                    WallSegment segment2 = WallSides[2].Segments[WallSides[2].Segments.Count - 1];
                    if (segment1.IsInside)
                    {
                        if (segment2.IsInside)
                        {
                            inner = true;
                        }
                    }
                }
                else
                {
                    // check last for reverse segments
                    WallSegment segment1 = WallSides[0].Segments[WallSides[0].Segments.Count - 1];
                    WallSegment segment2 = WallSides[2].Segments[0];
                    if (segment1.IsInside)
                    {
                        if (segment2.IsInside)
                        {
                            inner = true;
                        }
                    }
                }
            }
            return inner;
        }

        /// <summary>
        /// Returns all segments of the wall that reference a room as <see cref="WallSegmentList"/>.
        /// </summary>
        public WallSegmentList GetRoomSegments()
        {
            WallSegmentList segments = new WallSegmentList();
            for (int i = 0; i < 4; i++)
            {
                foreach (WallSegment segment in wallSides[i].Segments)
                {
                    if (segment.Reference != null)
                    {
                        if (segment.Reference is BRoom)
                        {
                            int r1 = segments.Add(segment);
                        }
                    }
                }
            }

            return segments;
        }

        /// <summary>
        /// Returns the inner one of the two long wall sides, or null if there are no wall sides.
        /// If only the first long side is inside it is returned, otherwise the second one.
        /// </summary>
        public WallSide GetInnerWallSide()
        {
            if (WallSides == null || WallSides.IsEmpty)
            {
                return null;
            }

            WallSide side;
            // Side 0 is returned only when it is inside and side 2 is outside. In every other
            // case, including both sides outside, side 2 is returned.
            if (WallSides[0].IsOutside())
            {
                if (WallSides[2].IsOutside())
                {
                    side = WallSides[2];
                }
                else
                {
                    side = WallSides[2];
                }
            }
            else
            {
                if (WallSides[2].IsOutside())
                {
                    side = WallSides[0];
                }
                else
                {
                    side = WallSides[2];
                }
            }
            return side;
        }

        public virtual void BuildPrimalGeometry(bool buildSolids)
        {
            // The order matters: the wall sides are built from the top-view edges, and the roof
            // size is determined from the wall sides.
            BuildTopViewEdges();
            BuildTopViewEdgesIntersected();
            BuildWallSides();
            bool sideSize = DetermineSizeOfWallAboveRoof();

            SetHeightOfWallAboveRoof();

            if (buildSolids)
            {
                ConstructSolidGeometry();
            }
        }

        public virtual void BuildTopViewEdges()
        {
            // The direction is recomputed from the centre line, so it always matches the centre
            // line when the outline is built.
            if (topViewEdges == null) topViewEdges = new Poly2();

            direction = centerLine.p2 - centerLine.p1;
            direction.Normalize();

            topViewEdges.Points.Clear();
            Vector2 dir = new Vector2(direction);

            Vector2 p1 = new Vector2(centerLine.p1);
            Vector2 p2 = new Vector2(centerLine.p2);
            double halfThickness = Thickness / 2;
            // The corners are added as right of start, right of end, left of end, left of start,
            // each offset by half the thickness. For example, a thickness of 0.3 offsets each
            // corner by 0.15.
            Vector2 dum = p1.AddedToPoint(halfThickness, dir.PerpendicularedRight());

            int r1 = topViewEdges.Points.Add(new Vector2(dum.x, dum.y));

            dum = p2.AddedToPoint(halfThickness, dir.PerpendicularedRight());
            int r2 = topViewEdges.Points.Add(new Vector2(dum.x, dum.y));

            dum = p2.AddedToPoint(halfThickness, dir.Perpendiculared());
            int r3 = topViewEdges.Points.Add(new Vector2(dum.x, dum.y));

            dum = p1.AddedToPoint(halfThickness, dir.Perpendiculared());
            int r4 = topViewEdges.Points.Add(new Vector2(dum.x, dum.y));

            topViewEdges.Closed = true;

            // inner poly is by default the full topviewedges
            // used for room area measurements
            if (innerPoly == null) innerPoly = new Poly2();
            // innerPoly is overwritten with the full outline on every rebuild, so any earlier
            // trimming is lost.
            innerPoly.CopyValuesFrom(topViewEdges);
            innerPoly.Closed = true;
        }

        public virtual void BuildTopViewEdgesIntersected()
        {
            if (topViewEdges == null) return;

            if (topViewEdgesIntersected == null) topViewEdgesIntersected = new Poly2();

            topViewEdgesIntersected.Points.Clear();
            // This starts as an unintersected copy of the outline.
            topViewEdgesIntersected.CopyValuesFrom(topViewEdges);
        }

        public virtual void BuildWallSides()
        {
            if (topViewEdges == null) return;

            if (wallSides == null) wallSides = new WallSideArray();

            // Update is expected to produce four sides, each with at least one segment, because
            // the linking below indexes segment 0 of each side.
            wallSides.Update(this);
            // The first segments are linked into a ring 0 to 1 to 2 to 3 and back to 0. This
            // closing link from side 3 to side 0 completes the ring.
            wallSides[3].Segments[0].Next = wallSides[0].Segments[0];
            wallSides[0].Segments[0].Previous = wallSides[3].Segments[0];
            // set next and previous
            for (int i = 0; i < 3; i++)
            {
                wallSides[i].Segments[0].Next = wallSides[i + 1].Segments[0];
                wallSides[i + 1].Segments[0].Previous = wallSides[i].Segments[0];
            }
        }

        /// <summary>
        /// Rebuilds complete geometry of the wall from its position and dimension information.
        /// </summary>
        /// <param name="fireChangedEvent">fires a native cycore <see cref="BaseObject"/> modified event,
        /// non native ones are not informed.</param>
        public void Rebuild(bool fireChangedEvent)
        {
            // The solids are built before the roof sizing runs. isClipped is reset because freshly
            // built solids carry no clipping.
            ConstructSolidGeometry();
            bool sideSize = DetermineSizeOfWallAboveRoof();
            bool offsetComesFromNative = SetHeightOfWallAboveRoof();
            isClipped = false;

            if (fireChangedEvent) FireBaseObjectModifiedEvent(BaseObjectEventDescription.Modified, null);
        }

        public void Update(bool fromDialog)
        {
            if (fromDialog)
            {
                BuildTopViewEdges();
                BuildTopViewEdgesIntersected();
                // The inner poly is taken from the intersected outline, which has just been reset
                // to the full outline.
                innerPoly.CopyValuesFrom(topViewEdgesIntersected);
            }
        }

        public void CreateVisuObject()
        {
            visualizationObject = CreateVisualizationObject();
        }
    }
}
