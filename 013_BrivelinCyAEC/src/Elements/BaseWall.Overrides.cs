    /*
     * Partial wall class that handles picking a wall face, dropping materials, applying dialog
     * data, pasting, transforming, drawing and reloading. MD_SelectBaseObject works out which long
     * side and which segment of that side the user picked and stores them in selectedWallSide and
     * selectedSegment. MD_DeselectBaseObject resets both fields. These two handlers are only
     * hooked to the document in OnDeserializationFinished. A material set or drop in
     * UpdateModified uses the segment nearest the drop point and follows its Next links, so the
     * material spreads across connected segments of neighbouring walls. The Move, Rotate and
     * Transform overrides keep the cached center line, levels, plan outlines and segments in step
     * with the base object.
     */
    using System;
    using System.Drawing;
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Collections;
    using Brivelin.CyAEC.Materials;
    using Brivelin.CyAEC.Model;
    using Brivelin.CyAEC.Elements.Energy.Enev;
    using Brivelin.CyAEC.Elements.Layer;
    using Brivelin.CyAEC.Elements.Wall;
    using Brivelin.CyCatalog;
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Editing.AssignProperties;
    using Brivelin.CyCore.Quantities;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.PrilaZo;
    using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements
{
    /// <summary>
    /// <see cref="BaseWall"/> is the base for various wall types.
    /// </summary>
    public partial class BaseWall : AECElement, IAnchorPointsProvider, IMeasureIntersectionLinesProvider, IToggleOffsetProvider, IVolumeProvider, IAreaProvider, IChooseTargetOptionsProvider, ICustomTaskProvider, IResizableObject
    {
        #region Private Methods

        /// <summary>
        /// Runs for every object the document selects, so it first checks that the selected object
        /// is this wall. For a 2D view it compares plan distances from the click to the two long
        /// edges. For a 3D view it intersects the view ray with the two vertical face planes. The
        /// nearer side and the segment under the pick become the selected side and segment.
        /// </summary>
        private void MD_SelectBaseObject(object sender, SelectObjectEventArgs e)
        {
            BaseObject bo = e.BaseObject;
            if (bo != null && this == bo)
            {
                // Top view case: BangPoint is the click position, and only its x and y matter for
                // the segment test below.
                if (e.ViewMap is ViewMap2D)
                {
                    //workplane in top view
                    Vector2 v;
                    Line3 lineD;
                    v = new Vector2(e.BangPoint);
                    // lineA runs from corner 0 to corner 1 of the intersected outline and lineD
                    // from corner 2 to corner 3. The z values are taken from the center line ends
                    // only so that each Line3 is complete.
                    Line3 lineA = new Line3(this.topViewEdgesIntersected[0].x, this.topViewEdgesIntersected[0].y, this.centerLine.p1.z, this.topViewEdgesIntersected[1].x, this.topViewEdgesIntersected[1].y, this.centerLine.p2.z);
                    lineD = new Line3(this.topViewEdgesIntersected[2].x, this.topViewEdgesIntersected[2].y, this.centerLine.p2.z, this.topViewEdgesIntersected[3].x, this.topViewEdgesIntersected[3].y, this.centerLine.p1.z);
                    double dA = lineA.GetDistanceTo(e.BangPoint);
                    double dD = lineD.GetDistanceTo(e.BangPoint);
                    // The edge nearer the click chooses the side. For example, 0.1 from lineA and
                    // 0.3 from lineD gives Right and searches wallSides[0]. Equal distances fall
                    // to the else branch and give Left.
                    if (dA < dD)
                    {
                        selectedWallSide = WallFaceLocation.Right;
                        foreach (var segment in this.wallSides[0].Segments)//west
                        {
                            // Segments shorter than 0.00001 are skipped so that no
                            // foot-of-perpendicular test is made against what is in effect a
                            // point.
                            if (segment.Length < 0.00001)
                            {
                                continue;
                            }
                            // The first segment whose foot of perpendicular from the click lies on
                            // it wins. If none matches, selectedSegment keeps whatever value it
                            // already had.
                            if (segment.PerpendicularPoint(v).OnLineSegment(segment.p1, segment.p2))
                            {
                                this.selectedSegment = segment;
                                break;
                            }
                        }
                    }
                    else
                    {
                        selectedWallSide = WallFaceLocation.Left;
                        foreach (var segment in this.wallSides[2].Segments)//east
                        {
                            if (segment.Length < 0.00001)
                            {
                                continue;
                            }
                            if (segment.PerpendicularPoint(v).OnLineSegment(segment.p1, segment.p2))
                            {
                                this.selectedSegment = segment;
                                break;
                            }
                        }
                    }
                }
                else if (e.ViewMap is ViewMap3D)
                {
                    // 3D case: each long face is built as a rectangle from lowerLevel to
                    // upperLevel over one plan edge of the intersected outline.
                    ViewMap3D vm = (ViewMap3D)e.ViewMap;
                    Poly3 polyD = new Poly3();
                    // polyD uses corners 0 and 1 at the bottom, then the same corners at the top,
                    // so its points go around the face in order.
                    int A = polyD.Points.Add(new Vector3(this.topViewEdgesIntersected[0].x, this.topViewEdgesIntersected[0].y, this.lowerLevel));
                    int B = polyD.Points.Add(new Vector3(this.topViewEdgesIntersected[1].x, this.topViewEdgesIntersected[1].y, this.lowerLevel));
                    int I = polyD.Points.Add(new Vector3(this.topViewEdgesIntersected[1].x, this.topViewEdgesIntersected[1].y, this.upperLevel));
                    int J = polyD.Points.Add(new Vector3(this.topViewEdgesIntersected[0].x, this.topViewEdgesIntersected[0].y, this.upperLevel));

                    Poly3 polyB = new Poly3();
                    // polyB does the same for corners 2 and 3, the face opposite polyD.
                    int C = polyB.Points.Add(new Vector3(this.topViewEdgesIntersected[2].x, this.topViewEdgesIntersected[2].y, this.lowerLevel));
                    int H = polyB.Points.Add(new Vector3(this.topViewEdgesIntersected[3].x, this.topViewEdgesIntersected[3].y, this.lowerLevel));
                    int N = polyB.Points.Add(new Vector3(this.topViewEdgesIntersected[3].x, this.topViewEdgesIntersected[3].y, this.upperLevel));
                    int M = polyB.Points.Add(new Vector3(this.topViewEdgesIntersected[2].x, this.topViewEdgesIntersected[2].y, this.upperLevel));

                    Ray viewRay = vm.GetViewRay(e.BangPoint);

                    // The planes are unbounded, so a hit may lie outside the face rectangle. The
                    // plan test against segment endpoints further down limits the result.
                    Plane planeD = new Plane(polyD);
                    Plane planeB = new Plane(polyB);

                    IntersectionResult resultD = planeD.Intersection(viewRay);
                    IntersectionResult resultB = planeB.Intersection(viewRay);

                    // dB starts equal to dD, so when planeB is missed the test dD <= dB holds and
                    // the Right side is taken.
                    if (resultD.IsIntersecting)
                    {
                        double dD = viewRay.origin.GetDistanceTo(resultD.Intersection3);
                        double dB = dD;
                        if (resultB.IsIntersecting)
                        {
                            dB = viewRay.origin.GetDistanceTo(resultB.Intersection3);
                        }
                        // The face hit closer to the ray origin wins. A tie also goes to the Right
                        // side.
                        if (dD <= dB)
                        {
                            selectedWallSide = WallFaceLocation.Right;
                            // The 3D hit point is reduced to plan x and y and tested against the
                            // segments of the chosen side.
                            Vector2 v = new Vector2(resultD.Intersection3);
                            foreach (WallSegment segment in this.wallSides[0].Segments)//west
                            {
                                if (v.OnLineSegment(segment.p1, segment.p2))
                                {
                                    this.selectedSegment = segment;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            selectedWallSide = WallFaceLocation.Left;
                            Vector2 v = new Vector2(resultB.Intersection3);
                            foreach (WallSegment segment in this.wallSides[2].Segments)//east
                            {
                                if (v.OnLineSegment(segment.p1, segment.p2))
                                {
                                    this.selectedSegment = segment;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the selection state to its neutral values (Top, no segment), so face-specific
        /// actions no longer use the last picked face.
        /// </summary>
        private void MD_DeselectBaseObject(object sender, SelectObjectEventArgs e)
        {
            selectedWallSide = WallFaceLocation.Top;
            this.selectedSegment = null;
        }

        #endregion Private Methods

        #region Overriden Methods

        public override void Select(ViewMan viewMan)
        {
            // In the top view the 2D representation is removed, the base selection runs, and the
            // representation is then inserted again. It is reinserted only while the wall is still
            // in its foil's object list, so a wall taken off the foil is not drawn again.
            if (viewMan is ViewManTopView)
            {
                this.RemoveRepresentation(viewMan, true);
                base.Select(viewMan);
                if (this.Foil.BaseObjectList.Contains(this))
                {
                    viewMan.InsertRepresentation(this);
                }
            }
            else
            {
                base.Select(viewMan);
            }
        }

        public override void Deselect(ViewMan viewMan)
        {
            // Mirrors Select: the top view representation is taken out and rebuilt around the base
            // deselection, with the same foil membership check.
            if (viewMan is ViewManTopView)
            {
                this.RemoveRepresentation(viewMan, true);
                base.Deselect(viewMan);
                if (this.Foil.BaseObjectList.Contains(this))
                {
                    viewMan.InsertRepresentation(this);
                }
            }
            else
            {
                base.Deselect(viewMan);
            }
        }

        /// <summary>
        /// From <see cref="Brivelin.CyCore.BaseObject"/>.
        /// </summary>
        /// <param name="modification"></param>
        /// <returns></returns>
        public override bool IsMutableBy(Modifications modification)
        {
            // Any request that includes Resize or Merge is refused, even when combined with other
            // flags. For example, Move together with Resize returns false, while Move alone
            // returns true.
            if (FlagSet.AnyFlagsSet(modification, Modifications.Resize | Modifications.Merge))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// From <see cref="Brivelin.CyCore.BaseObject"/>.
        /// </summary>
        /// <param name="eventArgs"></param>
        public override void UpdateModified(Brivelin.CyCore.BaseObjectEventArgs eventArgs)
        {
            // The base handling runs first. Only SetMaterial and Drop events then go on to spread
            // a visualization material over the segment under the drop point and the chain of
            // segments linked to it.
            base.UpdateModified(eventArgs);

            if (eventArgs.Description == BaseObjectEventDescription.SetMaterial || eventArgs.Description == BaseObjectEventDescription.Drop)
            {
                // no dropping materials on dormer walls!
                if (IsDormerWall)
                {
                    return;
                }
                // Any other data type attached to the event ends the handling without changes.
                BaseObjectEventDroppedMaterial dropData = eventArgs.Data as BaseObjectEventDroppedMaterial;
                if (dropData == null)
                {
                    return;
                }
                // The drop point is reduced to plan x and y before the closest segment of this
                // wall is found.
                Vector2 p = new Vector2(dropData.dropPoint);
                WallSegment droppedSegment = GetClosestSegment(p);
                if (droppedSegment == null)
                {
                    return;
                }
                // The Next links are recomputed for this wall on its story before the chain walk
                // below relies on them.
                BStory story = AECManager.GetStoryFromFoil(Document, this.Foil);
                WallIntersector.SetNextSegments(this, this.Foil, story);

                // MatID must index Props.Materials. A value at or beyond the count stops here
                // without changing anything.
                if (droppedSegment.MatID >= Props.Materials.Count)
                {
                    return;
                }

                IMaterial visuMaterial;
                // A non-negative VisuMaterialIndex points into this wall's visualizationMaterials
                // list. A negative index means the material carries its own VisuMaterial.
                int visuMatIndex = Props.Materials[droppedSegment.MatID].VisuMaterialIndex;
                if (visuMatIndex >= 0)
                {
                    visuMaterial = this.visualizationMaterials[visuMatIndex];
                }
                else
                {
                    visuMaterial = Props.Materials[droppedSegment.MatID].VisuMaterial;
                }

                if (visuMaterial == null)
                {
                    return;
                }

                // New values are copied into visuMaterial only for an actual material drop.
                // Otherwise the existing visualization material is reapplied together with the
                // texture transform.
                if (dropData.materialDropped)
                {
                    dropData.newMatData.CopyValuesTo(visuMaterial);
                }
                // View managers are switched off for the batch of removals and insertions. They
                // are switched back on in finally only if this call switched them off, so an
                // earlier disabled state is kept and an exception does not leave the views off.
                bool viewManStateChanged = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.OnlyNotInvisibleViewMans);
                try
                {
                    BRoom brOld = null;
                    // An inside segment may reference a room. The room is remembered so that its
                    // inner material can be updated after the walls.
                    if (droppedSegment.IsInside)
                    {
                        brOld = droppedSegment.Reference as BRoom;
                    }

                    // The chain starts with the dropped segment and follows Next. The walk stops
                    // on null, on a return to the start, on a segment with the same endpoints as
                    // the start, or on a segment already collected. For a ring S→T→U→S, it
                    // collects S, T and U and then stops.
                    WallSegmentList cl = new WallSegmentList();
                    WallSegment ws = droppedSegment.Next;
                    int r = cl.Add(droppedSegment);
                    while (ws != null && ws != droppedSegment)
                    {
                        if (ws.p1.NearEqual(droppedSegment.p1) && ws.p2.NearEqual(droppedSegment.p2))
                            break;

                        if (cl.Contains(ws))
                        {
                            break;
                        }
                        r = cl.Add(ws);
                        ws = ws.Next;
                    }
                    foreach (WallSegment wingedSegment in cl)
                    {
                        // A collected segment can belong to a neighbouring wall. Each wall gets
                        // the material applied through that segment's own MatID and is then
                        // removed from and reinserted into the views.
                        BaseWall wingedWall = wingedSegment.WallSide.Owner;
                        wingedWall.ApplyVisuMaterial(visuMaterial, dropData.materialDropped, wingedSegment.MatID, dropData.newTextureTransform);
                        Document.ViewManRemove(wingedWall, false);
                        // Visualization objects are disposed only for other walls before they are
                        // reinserted. This wall's own visualization object is not disposed here.
                        if (wingedWall.ObjectGuid != this.ObjectGuid)
                        {
                            wingedWall.DisposeVisualizationObject(false);
                        }
                        Document.ViewManInsert(wingedWall, false);
                    }
                    if (brOld != null)
                    {
                        // The remembered room takes the Props material at the dropped segment's
                        // MatID as its inner material.
                        brOld.SetInnerMat((AECMaterial)Props.Materials[droppedSegment.MatID]);
                    }
                }
                finally
                {
                    if (viewManStateChanged)
                    {
                        this.Document.EnableAllViewMans(true);
                    }
                }
            }
        }

        /// <summary>
        /// From <see cref="AECElement"/>.
        /// </summary>
        /// <param name="eventArgs"></param>
        protected override void OnApplyingData(ApplyingDataCancelEventArgs eventArgs)
        {
            // If the dependency check rejects the incoming data, the apply is cancelled and
            // nothing else runs. Otherwise Enev superstructure and layout properties are copied
            // from the first matching data object of each kind. A center line adjustment is also
            // cleared when the thickness stays the same.
            base.OnApplyingData(eventArgs);

            if (!this.OnApplyingDataEsstDependent(eventArgs.DataObjects))         //job:150009
            {
                eventArgs.Cancel = true;
                return;
            }

            if (eventArgs.DataObjects == null || eventArgs.DataObjects.Count == 0)
            {
                return;
            }

            Brivelin.CyAEC.Elements.Energy.Enev.EnevSuperstructureProperties superProps = this.EnevSuperStrucProps;
            if (superProps != null)
            {
                // Only the first EnevSuperstructureProperties in the list is copied. Any later
                // ones are ignored because of the break.
                foreach (var o in eventArgs.DataObjects)
                {
                    Brivelin.CyAEC.Elements.Energy.Enev.EnevSuperstructureProperties props = o as Brivelin.CyAEC.Elements.Energy.Enev.EnevSuperstructureProperties;
                    if (props != null)
                    {
                        superProps.CopyValuesFrom(props);
                        break;
                    }
                }
            }

            Brivelin.CyAEC.Elements.Layer.BaseLayoutProperties lp = this.LayoutProps;
            if (lp != null)
            {
                // LayoutProps should only be copied from ArcProperties and CompositeWallProperties
                // since their LayoutProps here can be accessed by Props.Thickness (later is used when rebuilding solids),
                // their generated WallProperties in the selection (whose LayoutProps is the pool props) shouldn't change
                foreach (var o in eventArgs.DataObjects)
                {
                    BaseLayoutProperties bpl = o as BaseLayoutProperties;
                    if (bpl != null)
                    {
                        lp.CopyValuesFrom(bpl);
                        break;
                    }
                }
            }

            // Only the first data object is checked here. If it has a nonzero CenterLineAdjustment
            // and its thickness nearly equals the current thickness, the adjustment on that
            // incoming object is set to zero. For example, current 0.24 and incoming 0.24 with
            // adjustment (0.01, 0, 0) leaves the adjustment at zero.
            Brivelin.CyAEC.Elements.Wall.BaseWallProperties props1 = eventArgs.DataObjects[0] as Brivelin.CyAEC.Elements.Wall.BaseWallProperties;
            if (props1 != null)
            {
                if (!props1.CenterLineAdjustment.NearEqual(Vector3.zeroVector))
                {
                    if (Util.NearEqual(Props.Thickness, props1.Thickness))
                    {
                        props1.CenterLineAdjustment = new Vector3();
                    }
                }
            }
        }

        /// <summary>
        /// From <see cref="AECElement"/>.
        /// </summary>
        /// <param name="eventArgs"></param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // Every material is relinked to visualizationMaterials first. Then the remaining work
            // depends on the dialog reason behind the apply, if there is one.
            base.OnAppliedData(eventArgs);

            foreach (AECMaterial m in Props.Materials)      //job:161832
            {
                m.UpdateVisuMaterials(this.visualizationMaterials);    //job:108153   
            }

            // Both a null eventArgs and a null inner EventArgs take this branch, which only copies
            // LayoutProps.Thickness into Props when the two differ.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                if (!Util.NearEqual(LayoutProps.Thickness, Props.Thickness))
                {
                    Props.Thickness = LayoutProps.Thickness;
                }
            }
            else
            {
                switch (eventArgs.EventArgs.Reason)
                {
                    default:
                        break;

                    // Ok runs a full Update(true), while ApplyValues only refreshes the
                    // visualization object. Any other reason does nothing more.
                    case DialogChangeReason.Ok:
                        this.Update(true);
                        break;

                    case DialogChangeReason.ApplyValues:
                        this.UpdateVisualizationObject();
                        break;
                }
            }
        }

        /// <summary>
        /// Overriden. From <see cref="Brivelin.CyCore.Object3D"/>.
        /// </summary>
        /// <param name="document"></param>
        /// <param name="foil"></param>
        /// <param name="copyObjects"></param>
        /// <param name="pasteObjects"></param>
        /// <returns></returns>
        public override bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
        {
            // Intersection is turned off while pasting, for this wall as well as others.
            // OnPastedObject sets the final mode once the paste is done.
            this.Props.IntersectionMode = IntersectionMode.Never;   //never effects this object as well       
            return base.PrepareForPasting(document, foil, copyObjects, pasteObjects);
        }

        /// <summary>
        /// Overriden. From <see cref="Brivelin.CyCore.Object3D"/>.
        /// </summary>
        /// <param name="eventArgs"></param>
        public override void OnPastedObject(CopyObjectsEventArgs eventArgs)
        {
            // After pasting, the mode becomes Always, or AdjustItselfOnly for moveable walls. It
            // is set before the base call so that the base paste handling sees the final mode.
            this.Props.IntersectionMode = IntersectionMode.Always;
            if (this.Props.WallType == WallType.Moveable)
            {
                this.Props.IntersectionMode = IntersectionMode.AdjustItselfOnly;
            }

            base.OnPastedObject(eventArgs);
        }

        /// <summary>
        /// Simple variation.Job:163238
        /// </summary>
        /// <param name="resizeData"></param>
        /// <param name="createUndoEntry"></param>
        public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
        {
            // The order is: base resize, then Reset(true, true), then intersection with the left
            // neighbour and then the right one.
            base.Resize(resizeData, createUndoEntry);
            this.Reset(true, true);
            bool left = this.IntersectLeftWall(); //intersection with neighbours can change edge points of this wall and the resulting width
            bool right = this.IntersectRightWall();
        }

        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            // Beyond the base move, every cached geometry item is translated by the same vector,
            // so no rebuild is needed. The z part of the move changes only the center line and the
            // two levels, because the outlines and segments are plan data.
            base.Move(translation, createUndoEntry);
            this.centerLine.Translate(translation);
            this.lowerLevel += translation.z;
            this.upperLevel += translation.z;
            this.topViewEdges.Translate(translation.x, translation.y);
            this.topViewEdgesIntersected.Translate(translation.x, translation.y);
            this.innerPoly.Translate(translation.x, translation.y);
            // The loop covers wallSides indices 0 to 3, so the list is expected to hold four
            // sides.
            for (int i = 0; i < 4; i++)
            {
                foreach (var segment in this.wallSides[i].Segments)
                {
                    segment.Translate(translation.x, translation.y);
                }
            }
        }

        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            // Only a rotation about an axis whose z is exactly 1 is applied. Any other axis,
            // including a downward or tilted one, returns before the base rotation.
            if (axis.z != 1)
            {
                return;
            }
            base.Rotate(center, axis, angle, createUndoEntry);

            // After the center line is rotated, direction is recomputed as the normalized vector
            // from p1 to p2.
            this.centerLine.Rotate(center, axis, angle);
            this.direction = this.centerLine.p2 - this.centerLine.p1;
            double len = this.direction.Normalize();
        }

        public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
        {
            base.Mirror(center, axis, createUndoEntry);

            // Mirroring moves anchorPointsStartIndex forward by two and keeps it within 0 to 3.
            // For example, 0 becomes 2, and 3 becomes 5 and then 1.
            this.anchorPointsStartIndex += 2;
            if (this.anchorPointsStartIndex >= 4)
            {
                this.anchorPointsStartIndex -= 4;
            }
        }

        public override void Mirror(Plane plane, bool createUndoEntry)
        {
            base.Mirror(plane, createUndoEntry);
            // Same index shift as the other Mirror overload, after the plane mirror.
            this.anchorPointsStartIndex += 2;
            if (this.anchorPointsStartIndex >= 4)
            {
                this.anchorPointsStartIndex -= 4;
            }
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);
            // The center line takes the full matrix. The levels are then reset from the z of the
            // object's transformation origin, with the upper level equal to the lower level plus
            // Height, and direction is renormalized.
            this.centerLine.Transform(matrix);
            lowerLevel = transformation.Matrix.Origin.z;
            upperLevel = transformation.Matrix.Origin.z + this.Height;
            this.direction = this.centerLine.p2 - this.centerLine.p1;
            double len = this.direction.Normalize();
        }
        /// <summary>
        /// Overriden. From <see cref="Brivelin.CyCore.Object3D"/>.
        /// </summary>
        /// <param name="viewMan"></param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // A wall of nearly zero length draws nothing in any 2D view.
            if (Util.NearZero(this.Length))
            {
                return;
            }
            double x = Util.Abs(this.direction.x);
            double y = Util.Abs(this.direction.y);

            // In the top view the center line is always drawn. After that, either the plain edge
            // outline is drawn, or the anchor points and the wall outline are drawn. Additional 2D
            // content is added in both cases.
            if (viewMan is ViewManTopView)
            {
                Poly2List pl = BuildTopViewPolys();

                #region center line

                InsertCenterLine(viewMan);
                #endregion center line

                if (this.showTopViewEdges)
                {
                    LineProperties lp = new LineProperties(LineStyle.Solid, 0, System.Drawing.Color.Black);
                    // The four edges close the loop 0→1→2→3→0. They cannot be selected and are
                    // moved to the back.
                    viewMan.InsertLineSegment(this, new Vector3(topViewEdges[0]), new Vector3(topViewEdges[1]), lp, V2DObjectBehaviorFlags.SelectionNotSensitive | V2DObjectBehaviorFlags.MoveToBack);
                    viewMan.InsertLineSegment(this, new Vector3(topViewEdges[1]), new Vector3(topViewEdges[2]), lp, V2DObjectBehaviorFlags.SelectionNotSensitive | V2DObjectBehaviorFlags.MoveToBack);
                    viewMan.InsertLineSegment(this, new Vector3(topViewEdges[2]), new Vector3(topViewEdges[3]), lp, V2DObjectBehaviorFlags.SelectionNotSensitive | V2DObjectBehaviorFlags.MoveToBack);
                    viewMan.InsertLineSegment(this, new Vector3(topViewEdges[3]), new Vector3(topViewEdges[0]), lp, V2DObjectBehaviorFlags.SelectionNotSensitive | V2DObjectBehaviorFlags.MoveToBack);
                    // A fixed intersection with at least one neighbour reference set is marked by
                    // filling the intersected outline in orange-red.
                    if (this.HasFixedIntersection())
                    {
                        FillProperties fp = new FillProperties(FillStyle.Solid, System.Drawing.Color.OrangeRed);
                        if (this.fixedIntersectedWallBeginning != null || this.fixedIntersectedWallEnd != null)
                        {
                            Poly2 poly2d = new Poly2(topViewEdgesIntersected);
                            viewMan.InsertPoly2(this, poly2d, lp, fp, V2DObjectBehaviorFlags.SelectionNotSensitive);
                        }
                    }
                }
                else
                {
                    // Anchor points are left out when the axis display setting is on, because that
                    // setting draws the center line as an arrow instead.
                    if (!AECManager.Settings.Diverse.Wallaxisshow)    //job:153284 not to draw anchor
                    {
                        this.InsertAnchorPoints(viewMan, pl);
                    }

                    this.InsertWallOutline(viewMan, pl);
                }

                this.InsertAdditional2DRep(viewMan);
            }

            if (viewMan is ViewManSection)
            {
                // In a section view, missing solids are rebuilt before the cut is drawn.
                if (this.Solids == null || this.Solids.Count == 0)
                {
                    this.Rebuild(false);
                }
                InsertSolid2DRep(viewMan, Brivelin.CyGUI.Drawing.LineProperties.Default, Brivelin.CyGUI.Drawing.FillProperties.Empty);
            }
        }

        /// <summary>
        /// Draws the center line as a blue arrow from p1 to p2 when axis display is on, and as a
        /// plain line otherwise. Any exception is logged with its stack trace instead of being
        /// thrown, so drawing of the wall goes on.
        /// </summary>
        private void InsertCenterLine(ViewMan2D viewMan)
        {
            try
            {
                double distance = centerLine.p1.GetDistanceTo(centerLine.p2);
                if (!Util.NearZero(distance))
                {
                    // These are the plan cosine and sine of the center line direction. For p1
                    // (0,0) and p2 (3,4), the distance is 5, cos is 0.6 and sin is 0.8.
                    double cos = (centerLine.p2.x - centerLine.p1.x) / (distance);
                    double sin = (centerLine.p2.y - centerLine.p1.y) / (distance);

                    if (AECManager.Settings.Diverse.Wallaxisshow)  //job:153284 to correct centerline side view assignment
                    {
                        LineProperties lpArrow = new LineProperties(LineStyle.Solid, 0.2f, System.Drawing.Color.Blue);
                        double headLength = 0.25;
                        double arrowHeight = 0.05;

                        // The arrow is defined in a local frame along the x axis: the shaft runs
                        // from 0 to distance, and the head points sit 0.25 back from the tip and
                        // 0.05 to each side. Each point is then rotated by the wall direction and
                        // moved to p1.
                        Vector2[] av = { new Vector2(0, 0), new Vector2(distance, 0), new Vector2(distance - headLength, arrowHeight), new Vector2(distance - headLength, -arrowHeight) };

                        for (int i = 0; i < av.Length; i++)
                        {
                            av[i].Rotate(Vector2.zeroVector, sin, cos);
                            av[i].Translate(new Vector2(centerLine.p1));
                        }

                        // j trails i by one and wraps to 1, which gives the segments 0-1, 1-2, 2-3
                        // and 3-1. These are the shaft and a closed triangular head. They are
                        // drawn one priority above the wall.
                        for (int i = 0, j = 0; i < av.Length; i++)
                        {
                            j++;
                            if (j >= av.Length)
                            {
                                j = 1;
                            }
                            viewMan.InsertLineSegment(this, av[i], av[j], lpArrow, V2DObjectBehaviorFlags.SelectionNotSensitive | V2DObjectBehaviorFlags.MoveToBack, this.drawingPriority + 1);
                        }
                    }
                    else
                    {
                        viewMan.InsertLineSegment(this, this.centerLine.p1, this.centerLine.p2, new LineProperties(), V2DObjectBehaviorFlags.MoveToBack);
                    }
                }
            }
            catch (Exception exce)
            {
                Brivelin.PrilaZo.Logging.Log(this, exce.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Overriden. From <see cref="Brivelin.CyCore.Object3D"/>.
        /// </summary>
        /// <param name="viewMan"></param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
            // A wall with no length, or with a center line of no length, gets no 3D
            // representation. Missing solids are rebuilt lazily before the base inserts them.
            if (Util.NearZero(this.Length) || Util.NearZero(centerLine.p1.GetDistanceTo(centerLine.p2)))
            {
                return;
            }
            if (this.Solids == null || this.Solids.Count == 0)
            {
                this.Rebuild(false);
            }
            base.Insert3DRep(viewMan);
        }

        /// <summary>
        /// Overriden. Access the 2D representation of this object. AEC objects have the option to provide a 2D function
        /// different from their graph area in order to e.g. draw a calss while using non-transparent 3D glass.
        /// </summary>
        /// <param name="viewMan"></param>
        /// <returns></returns>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // In the top view, a new closed Poly2 filled from the intersected outline is returned.
            // Other views use the base polygon.
            if (viewMan is ViewManTopView)
            {
                Poly2 p = new Poly2();
                p.CopyValuesFrom(this.topViewEdgesIntersected);
                p.Closed = true;
                return p;
            }
            return base.GetPoly2D(viewMan);
        }

        #endregion Overriden Methods

        public override object Clone()
        {
            // The clone gets a fresh GUID so that it counts as a separate object. Its
            // visualization materials are cloned or instantiated and then relinked to the clone's
            // own visualizationMaterials list.
            BaseWall wall = new BaseWall(this);
            wall.objectGuid = System.Guid.NewGuid();
            wall.Props.Materials.CloneOrInstantiateVisuMaterials();//job:150781
            wall.Props.Materials.UpdateVisuMaterials(wall.visualizationMaterials);
            return wall;
        }

        public override object CloneUndo()
        {
            // Unlike Clone, no new GUID is assigned and the materials are not cloned or relinked;
            // this is left entirely to the constructor.
            return new BaseWall(this);
        }

        public override void OnReconstructReferences()
        {
            // After loading, texture transforms are trimmed to the material count and
            // visualization material links are repaired. The fixed neighbour walls are then looked
            // up again from their stored GUIDs.
            base.OnReconstructReferences();
            // Extra transforms are removed from the end. For example, 5 transforms and 3 materials
            // leave the first 3.
            while (Props.TextureTransformList.Count > Props.Materials.Count)    //job:159338
            {
                Props.TextureTransformList.RemoveAt(Props.TextureTransformList.Count - 1);
            }

            bool needsClone = false;//job:162354
            for (int i = 0; i < Props.Materials.Count; i++)
            {
                AECMaterial am = (AECMaterial)Props.Materials[i];
                if (am != null)
                {
                    // An index at or beyond the material count is replaced by the visualization
                    // material at the same position i. A clone pass is then flagged.
                    if (Props.Materials[i].VisuMaterialIndex >= Props.Materials.Count)//job:160260
                    {
                        am.VisuMaterial = this.visualizationMaterials[i];
                        needsClone = true;
                    }
                }
                // A negative index with no VisuMaterial takes the visualization material at
                // position i, when the list is long enough, and also flags a clone pass.
                if (am.VisuMaterialIndex < 0)
                {
                    if (am.VisuMaterial == null)
                    {
                        //set up visu materials from other materials
                        if (this.visualizationMaterials.Count > i)
                        {
                            am.VisuMaterial = this.visualizationMaterials[i];
                            needsClone = true;
                        }
                    }
                }
                am.ResetVisuMaterialIndex();
            }
            // A single clone or instantiation pass runs after the loop, covering every material
            // whose visualization material was reassigned.
            if (needsClone)
            {
                Props.Materials.CloneOrInstantiateVisuMaterials();
            }

            foreach (AECMaterial m in Props.Materials)      //job:161832
            {
                m.UpdateVisuMaterials(this.visualizationMaterials);
            }

            // reconstruct fixed intersected wall from guid
            if (this.fixedIntersectedWallBeginningGuid != Guid.Empty)
            {
                this.fixedIntersectedWallBeginning = this.Document.FindBaseObjectByGuid(this.fixedIntersectedWallBeginningGuid) as BaseWall;
            }
            if (this.fixedIntersectedWallEndGuid != Guid.Empty)
            {
                this.fixedIntersectedWallEnd = this.Document.FindBaseObjectByGuid(this.fixedIntersectedWallEndGuid) as BaseWall;
            }
        }

        public override void OnReconstructSolidGeometry()
        {
            // The primal geometry is rebuilt only after the base has reconstructed the solid
            // geometry.
            base.OnReconstructSolidGeometry();
            this.BuildPrimalGeometry(true);
        }

        public override void OnDeserializationFinished()
        {
            // If any material index points beyond the material count, the whole visualization list
            // is cleared, all indexes are reset, and the materials are cloned or instantiated and
            // relinked. After that, the select and deselect handlers are hooked to the document.
            base.OnDeserializationFinished();
            bool tobeRecreate = false;
            foreach (AECMaterial m in Props.Materials)
            {
                if (m.VisuMaterialIndex >= Props.Materials.Count)
                {
                    tobeRecreate = true;
                }
            }
            if (tobeRecreate)
            {
                this.visualizationMaterials.Clear();
                foreach (AECMaterial m in Props.Materials)
                {
                    m.ResetVisuMaterialIndex();
                }
                Props.Materials.CloneOrInstantiateVisuMaterials();
                foreach (AECMaterial m in Props.Materials)      //job:161832
                {
                    m.UpdateVisuMaterials(this.visualizationMaterials);
                }
            }
            this.Document.SelectingBaseObject += new SelectObjectEventHandler(MD_SelectBaseObject);
            this.Document.DeselectingBaseObject += new SelectObjectEventHandler(MD_DeselectBaseObject);
        }

        #region IToggleOffsetProvider Members

        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            // Five offsets are added, all measured from the start of the center line: to plan
            // corners 0 and 1, to the end of the center line, and to corners 2 and 3, in that
            // order. The method always returns true.
            int a = toggleOffsets.Add(centerLine.p1 - new Vector3(this.topViewEdges[0]));
            int b = toggleOffsets.Add(centerLine.p1 - new Vector3(this.topViewEdges[1]));
            int c = toggleOffsets.Add(centerLine.p1 - centerLine.p2);
            int d = toggleOffsets.Add(centerLine.p1 - new Vector3(this.topViewEdges[2]));
            int e = toggleOffsets.Add(centerLine.p1 - new Vector3(this.topViewEdges[3]));
            return true;
        }
        #endregion

        #region ITypeNameProvider Members

        /// <summary>
        /// Gets the type name of walls for the specified case.
        /// </summary>
        /// <param name="nameCase"></param>
        /// <returns></returns>
        public override string GetTypeName(Brivelin.CyGUI.Base.TypeNameCase nameCase)
        {
            // Singular, plural and insert-button names come from resource strings. Every other
            // case is passed on to the base.
            switch (nameCase)
            {
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString(Resources.String_Wall);

                case TypeNameCase.Plural:
                    return ResourceHelper.GetString(Resources.String_Wall_Plural);
                case TypeNameCase.PluralButton:
                    return ResourceHelper.GetString(Resources.Button_InsertWalls);
                default:
                    return base.GetTypeName(nameCase);
            }
        }
        #endregion
    }
}
