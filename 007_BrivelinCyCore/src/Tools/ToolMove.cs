/*
 * Moves the current selection by a translation vector that follows the pointer, optional snap
 * offsets and per-axis locks. The constructor turns the selection into a list of modifications,
 * each carrying its own origin, cursor and constraint stack. It also picks a start point: one
 * object's mutation origin, the base-centre of the bounds of several objects, or, in
 * reference-point mode, the first clicked point. ComputeTranslation derives the translation from
 * the start point, and MoveSelectedObjects applies it per object after that object's constraints.
 * ToolMoveOptionsControl writes into the same translation and toggles the DisableX/Y/Z properties,
 * which recompute it.
 */
namespace Brivelin.CyCore.Tools
{
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Cursors;
    using Brivelin.CyCore.Tools.MultiSelection;
    using Brivelin.CyGUI;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.MeltaBex.Public;
    using Brivelin.MeltaBex.SceneGraph;
    using System;
    using ResourceHelper = Brivelin.CyCore.ResourceHelper;

    public class ToolMove : Tool, IMultiSelectionTool
    {
        /// <summary>
        /// A single instance for the tool's whole life. The Translation property hands out this
        /// same object, and the options control writes its components directly.
        /// </summary>
        protected readonly Vector3 translation = new Vector3();
        protected readonly MultiSelectionModificationList transformableObjects;
        /// <summary>
        /// These flags start false and are only set true during construction when some selected
        /// object refuses that axis; after that only the Disable properties change them.
        /// </summary>
        private bool disableX;
        private bool disableY;
        private bool disableZ;
        protected readonly bool withReferencePoint;
        /// <summary>
        /// Null until a start point is known. While it is null, ComputeTranslation does nothing and
        /// TransferPoint treats the next point as the start.
        /// </summary>
        private Vector3 startPoint;
        private readonly bool showOptionsControl;
        private readonly bool finishOnMouseUp;

        public ToolMove(Document doc, BFoil foil, bool withReferencePoint, bool showOptionsControl, bool finishOnMouseUp) : base(doc, foil, null, null, Tool.ExclusiveMode.Exclusive)
        {
            this.restrictToWorkingPlane = false;
            this.startPoint = null;
            this.withReferencePoint = withReferencePoint;
            this.showOptionsControl = showOptionsControl;
            this.finishOnMouseUp = finishOnMouseUp;
            // Only objects movable along at least one axis become modifications.
            this.transformableObjects = new MultiSelectionModificationList(this.document.SelectedObjects.Count);
            IIBaseObjectEnumerator enumerator = this.document.SelectedObjects.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    BaseObject transformableObject = (BaseObject) enumerator.Current;
                    if (transformableObject.IsMutableBy(Modifications.MoveX) || (transformableObject.IsMutableBy(Modifications.MoveY) || transformableObject.IsMutableBy(Modifications.MoveZ)))
                    {
                        BaseObject mutationParent = transformableObject.GetMutationParent(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
                        // A child whose mutation parent is also selected is skipped and left for
                        // the move of the parent.
                        if ((mutationParent == null) || !this.document.SelectedObjects.Contains(mutationParent))
                        {
                            MultiSelectionModification modification = new MultiSelectionModification(transformableObject);
                            ToolConstraint mutationConstraint = transformableObject.GetMutationConstraint(this, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
                            if (mutationConstraint != null)
                            {
                                modification.ToolConstraintStack.Push(mutationConstraint);
                            }
                            // The disable flags accumulate across the selection. An axis
                            // constraint pushed here reflects every refusal gathered up to and
                            // including this object.
                            if (!transformableObject.IsMutableBy(Modifications.MoveX))
                            {
                                this.disableX = true;
                            }
                            if (!transformableObject.IsMutableBy(Modifications.MoveY))
                            {
                                this.disableY = true;
                            }
                            if (!transformableObject.IsMutableBy(Modifications.MoveZ))
                            {
                                this.disableZ = true;
                            }
                            if (this.disableX || (this.disableY || this.disableZ))
                            {
                                modification.ToolConstraintStack.Push(new ToolConstraintAxis(this.disableX, this.disableY, this.disableZ));
                            }
                            Vector3 mutationOrigin = transformableObject.GetMutationOrigin(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
                            modification.MutationOrigin.CopyValuesFrom(mutationOrigin);
                            modification.Cursor = transformableObject.GetMutationCursor(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ, this, mutationOrigin);
                            // Objects that supply no cursor of their own get a generic cursor
                            // anchored at their mutation origin.
                            if (modification.Cursor == null)
                            {
                                modification.Cursor = new CursorBaseObject(this, transformableObject, mutationOrigin);
                            }
                            this.transformableObjects.Add(modification);
                        }
                    }
                }
            }
            finally
            {
                IDisposable disposable = enumerator as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            // In reference-point mode the start point stays null, so the user's first click sets
            // it in TransferPoint.
            if (!this.withReferencePoint && (this.transformableObjects.Count > 0))
            {
                if (this.transformableObjects.Count == 1)
                {
                    // A single object moves relative to its own mutation origin, and it may add
                    // its own snap offsets.
                    this.startPoint = this.transformableObjects[0].TransformableObject.GetMutationOrigin(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
                    IToggleOffsetProvider toggleOffsetProvider = this.transformableObjects[0].TransformableObject as IToggleOffsetProvider;
                    if (toggleOffsetProvider != null)
                    {
                        toggleOffsetProvider.AddToggleOffsets(this.toggleOffsets, Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
                    }
                }
                else
                {
                    // For several objects, constructional elements contribute the world bounds of
                    // their scene node. Other objects contribute only when the current view is 2D,
                    // as the world-space points of their 2D outline.
                    BoundingBox box = new BoundingBox();
                    IMultiSelectionModificationEnumerator enumerator2 = this.transformableObjects.GetEnumerator();
                    try
                    {
                        while (enumerator2.MoveNext())
                        {
                            BConstructionalElement element;
                            MultiSelectionModification current = enumerator2.Current;
                            if ((element = current.TransformableObject as BConstructionalElement) != null)
                            {
                                ISceneNode visualizationObject = element.GetVisualizationObject();
                                if (visualizationObject != null)
                                {
                                    IBounds worldBounds = visualizationObject.WorldBounds;
                                    box.AddBounds(worldBounds);
                                }
                                continue;
                            }
                            ViewMap2D ep = this.currentViewMap as ViewMap2D;
                            if (ep != null)
                            {
                                Poly2 poly = current.TransformableObject.GetPoly2D(ep.ViewMan as ViewMan2D);
                                IBounds box4 = new BoundingBox();
                                IVector2Enumerator enumerator3 = poly.Points.GetEnumerator();
                                try
                                {
                                    while (enumerator3.MoveNext())
                                    {
                                        Vector3 worldPoint = ep.ViewManCtoWorldC(enumerator3.Current);
                                        box4.AddPoint(worldPoint.x, worldPoint.y, worldPoint.z);
                                    }
                                }
                                finally
                                {
                                    IDisposable disposable2 = enumerator3 as IDisposable;
                                    if (disposable2 != null)
                                    {
                                        disposable2.Dispose();
                                    }
                                }
                                box.AddBounds(box4);
                            }
                        }
                    }
                    finally
                    {
                        IDisposable disposable3 = enumerator2 as IDisposable;
                        if (disposable3 != null)
                        {
                            disposable3.Dispose();
                        }
                    }
                    // If nothing contributed bounds, startPoint stays null and the first click
                    // sets it, as in reference-point mode.
                    if (!box.Empty)
                    {
                        Vector3 boxMin = box.BoxMin;
                        Vector3 boxMax = box.BoxMax;
                        // The start point takes its z from the bottom of the box. The eight
                        // offsets run from it to the four bottom corners and then the four top
                        // corners. For example, a start point of (1,2,0) and a box minimum of
                        // (0,0,0) give a first offset of (1,2,0).
                        this.startPoint = box.SphereCenter;
                        this.startPoint.z = boxMin.z;
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMin.x, boxMin.y, boxMin.z));
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMax.x, boxMin.y, boxMin.z));
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMax.x, boxMax.y, boxMin.z));
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMin.x, boxMax.y, boxMin.z));
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMin.x, boxMin.y, boxMax.z));
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMax.x, boxMin.y, boxMax.z));
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMax.x, boxMax.y, boxMax.z));
                        this.toggleOffsets.Add(this.startPoint - new Vector3(boxMin.x, boxMax.y, boxMax.z));
                    }
                }
            }
            if (this.startPoint != null)
            {
                // Starting the current point at the start point gives a zero translation until the
                // pointer moves.
                this.currentPoint.CopyValuesFrom(this.startPoint);
            }
            // Without a reference point the multi-selection cursor and constraint apply at once.
            // In reference-point mode they are installed after the first click in TransferPoint.
            if (!this.withReferencePoint)
            {
                this.cursor = new CursorMultiSelection(this, this.transformableObjects);
                this.ToolConstraintStack.Push(new ToolConstraintMultiSelection(this.transformableObjects));
            }
            else
            {
                this.cursor = new CursorStandard(this, CursorStandard.CursorType.CrossWire);
            }
            // The options window opens here only when the start point is already known. In
            // reference-point mode it is created after the first click.
            if (showOptionsControl && !this.withReferencePoint)
            {
                this.optionsControl = new ToolMoveOptionsControl(this, this.disableX, this.disableY, this.disableZ);
            }
            else if (((this.startViewMap != null) && (this.startViewMap.ViewMan != null)) && !this.disableZ)
            {
                if (this.startViewMap.ViewMan is ViewManTopView)
                {
                    // This goes through the property, not the field, so the translation and axis
                    // constraints are recomputed.
                    this.DisableZ = true;
                }
            }
        }

        public void InitializeConstrainPoint(Vector3 point)
        {
            // Without a start point there is nothing to measure from, so the call is ignored.
            if (this.startPoint != null)
            {
                this.ComputeTranslation(point);
            }
        }

        public override Tool.Result Finish(bool aborted)
        {
            Tool.Result result = base.Finish(aborted);
            // Objects move only when the base finish reports Done and the tool was not aborted.
            if (!aborted && (result == Tool.Result.Done))
            {
                this.MoveSelectedObjects();
            }
            return result;
        }

        public Vector3 GetCurrentPoint(MultiSelectionModification selectionModification)
        {
            // With no modification given, the result is a copy of the tool's current point, so
            // callers cannot alter it through the returned vector.
            if (selectionModification == null)
            {
                return new Vector3(this.currentPoint);
            }
            // The point is the object's origin shifted by the shared translation and then passed
            // through that object's own constraints.
            Vector3 point = selectionModification.MutationOrigin + this.translation;
            selectionModification.ToolConstraintStack.ConstrainPoint(this, ref point);
            return point;
        }

        protected virtual void MoveSelectedObjects()
        {
            // A single object is skipped when the translation is near zero. In reference-point
            // mode its constraints are applied first and the difference from its origin becomes
            // the move.
            if (this.transformableObjects.Count == 1)
            {
                if (!Util.NearZero(this.translation.LengthSquared))
                {
                    if (this.withReferencePoint)
                    {
                        Vector3 vector = new Vector3(this.translation);
                        Vector3 point = this.transformableObjects[0].MutationOrigin + vector;
                        // lastCurrentPoint is set to this object's origin before its constraint
                        // stack runs.
                        this.lastCurrentPoint.CopyValuesFrom(this.transformableObjects[0].MutationOrigin);
                        this.transformableObjects[0].ToolConstraintStack.ConstrainPoint(this, ref point);
                        vector = point - this.transformableObjects[0].MutationOrigin;
                        this.document.MoveObject(this.transformableObjects[0].TransformableObject, vector, true);
                    }
                    else
                    {
                        this.document.MoveObject(this.transformableObjects[0].TransformableObject, this.translation, true);
                    }
                }
            }
            else
            {
                // Each object is constrained separately, so the objects can receive different
                // translations. All of them are then moved in one MoveObjects call. This branch
                // also runs with empty lists when nothing was movable.
                BaseObjectCollList baseObjects = new BaseObjectCollList(this.transformableObjects.Count);
                Vector3List translations = new Vector3List(this.transformableObjects.Count);
                IMultiSelectionModificationEnumerator enumerator = this.transformableObjects.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        MultiSelectionModification current = enumerator.Current;
                        Vector3 vector2 = new Vector3(this.translation);
                        Vector3 point = current.MutationOrigin + vector2;
                        this.lastCurrentPoint.CopyValuesFrom(current.MutationOrigin);
                        current.ToolConstraintStack.ConstrainPoint(this, ref point);
                        vector2 = point - current.MutationOrigin;
                        baseObjects.Add(current.TransformableObject);
                        translations.Add(vector2);
                    }
                }
                finally
                {
                    IDisposable disposable = enumerator as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                this.document.MoveObjects(baseObjects, translations, true);
            }
            this.UpdateAllViews(ViewUpdateReason.ClearCursor);
        }

        public override Tool.Result OnMouseMove(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap)
        {
            Tool.Result result = base.OnMouseMove(sender, e, viewMap);
            // Mirrors the live translation into the options editors while the pointer moves.
            ToolMoveOptionsControl optionsControl = this.optionsControl as ToolMoveOptionsControl;
            if (optionsControl != null)
            {
                optionsControl.CurrentDX = this.translation.x;
                optionsControl.CurrentDY = this.translation.y;
                optionsControl.CurrentDZ = this.translation.z;
            }
            return result;
        }

        public override Tool.Result OnMouseUp(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap, System.Windows.Forms.ContextMenu contextMenu)
        {
            // In finish-on-mouse-up mode, releasing the button transfers the current point plus
            // the external offset instead of deferring to the base handling.
            if (this.finishOnMouseUp)
            {
                this.currentPoint += this.externalOffset;
                return this.TransferPoint(this.currentPoint);
            }
            return base.OnMouseUp(sender, e, viewMap, contextMenu);
        }

        public override void SetStatusbarText()
        {
            // Each component and the length are rounded to two decimals.
            Application.StatusbarText = string.Format("(Delta X, Delta Y, Delta Z) {0}: ({1}, {2}, {3}) , {4} : {5} ", new object[] { ResourceHelper.GetString("T476911"), Util.Round(this.translation.x, 2), Util.Round(this.translation.y, 2), Util.Round(this.translation.z, 2), ResourceHelper.GetString("T476956"), Util.Round(this.translation.Length, 2) });
        }

        protected override Tool.Result TransferPoint(Vector3 point)
        {
            // The base handling always runs first. With nothing movable the tool ends immediately.
            Tool.Result result = base.TransferPoint(point);
            if (this.transformableObjects.Count == 0)
            {
                return Tool.Result.Done;
            }
            // The first transferred point becomes the start. In a top view its z snaps to the
            // working plane, and every modification's LastCurrentPoint is reset to it.
            if (this.startPoint == null)
            {
                this.startPoint = new Vector3(point);
                if (this.currentViewMap.ViewMan is ViewManTopView)
                {
                    this.startPoint.z = this.foil.WorkingPlane.PlanePoint.z;
                }
                this.currentPoint.CopyValuesFrom(this.startPoint);
                this.lastCurrentPoint.CopyValuesFrom(this.startPoint);
                IMultiSelectionModificationEnumerator enumerator = this.transformableObjects.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        enumerator.Current.LastCurrentPoint.CopyValuesFrom(this.startPoint);
                    }
                }
                finally
                {
                    IDisposable disposable = enumerator as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                if (this.showOptionsControl)
                {
                    this.optionsControl = new ToolMoveOptionsControl(this, this.disableX, this.disableY, this.disableZ);
                }
                // The old cursor is cleared before the multi-selection cursor replaces it and is
                // drawn. The start point is passed through the new constraint before that
                // constraint is pushed, so later points are measured from a constrained start.
                this.UpdateAllViews(ViewUpdateReason.ClearCursor);
                this.cursor = new CursorMultiSelection(this, this.transformableObjects);
                ToolConstraint toolConstraint = new ToolConstraintMultiSelection(this.transformableObjects);
                toolConstraint.ConstrainPoint(this, ref this.startPoint);
                this.ToolConstraintStack.Push(toolConstraint);
                this.UpdateAllViews(ViewUpdateReason.DrawCursor);
                return Tool.Result.GoOn;
            }
            // Once a start point exists, the transferred point ends the move.
            this.ComputeTranslation(point);
            this.MoveSelectedObjects();
            return Tool.Result.Done;
        }

        /// <summary>
        /// Brings every object's axis constraint in line with the current flags, resetting an
        /// existing one or pushing a new one where none exists.
        /// </summary>
        private void UpdateAxisConstraints()
        {
            IMultiSelectionModificationEnumerator enumerator = this.transformableObjects.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    MultiSelectionModification current = enumerator.Current;
                    if (current.ToolConstraintStack != null)
                    {
                        ToolConstraintAxis axis = current.ToolConstraintStack.Peek(typeof(ToolConstraintAxis)) as ToolConstraintAxis;
                        if (axis != null)
                        {
                            axis.Reset(this.disableX, this.disableY, this.disableZ);
                        }
                        else
                        {
                            current.ToolConstraintStack.Push(new ToolConstraintAxis(this.disableX, this.disableY, this.disableZ));
                        }
                    }
                }
            }
            finally
            {
                IDisposable disposable = enumerator as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        private void ComputeTranslation(Vector3 point)
        {
            if (this.startPoint != null)
            {
                // The translation is the pointer's offset from the start plus the active toggle
                // offset, with locked axes zeroed. A start of (1,1,0), a point of (4,5,2), a zero
                // offset and Z locked give (3,4,0).
                this.translation.CopyValuesFrom(point - this.startPoint + this.ToggleOffset);
                if (this.disableX)
                {
                    this.translation.x = 0.0;
                }
                if (this.disableY)
                {
                    this.translation.y = 0.0;
                }
                if (this.disableZ)
                {
                    this.translation.z = 0.0;
                }
            }
        }

        public bool WithReferencePoint
        {
            get
            {
                return this.withReferencePoint;
            }
        }

        public MultiSelectionModificationList MultiSelection
        {
            get
            {
                return this.transformableObjects;
            }
        }

        public virtual Vector3 StartPoint
        {
            get
            {
                return this.startPoint;
            }
        }

        public Vector3 Translation
        {
            get
            {
                return this.translation;
            }
        }

        public override Vector3 ToggleOffset
        {
            get
            {
                // Only a single selected object may reshape the snap offset, and it does so on a
                // copy of the base value.
                if (this.transformableObjects.Count != 1)
                {
                    return base.ToggleOffset;
                }
                Vector3 toggleOffset = new Vector3(base.ToggleOffset);
                if (this.transformableObjects[0].TransformableObject is IToggleOffsetProvider)
                {
                    (this.transformableObjects[0].TransformableObject as IToggleOffsetProvider).TransformToggleOffset(toggleOffset);
                }
                return toggleOffset;
            }
        }

        public bool DisableX
        {
            get
            {
                return this.disableX;
            }
            set
            {
                // The current point is rebuilt from the start point and the translation, which may
                // just have been edited in the options control. The translation is then
                // recomputed, zeroing the newly locked axis, before the constraints and the
                // displayed point follow.
                this.disableX = value;
                if (this.startPoint != null)
                {
                    this.currentPoint.CopyValuesFrom(this.startPoint + this.translation);
                }
                this.ComputeTranslation(this.currentPoint);
                this.UpdateAxisConstraints();
                if (this.startPoint != null)
                {
                    this.SetCurrentPoint(this.startPoint + this.translation, false);
                }
            }
        }

        public bool DisableY
        {
            get
            {
                return this.disableY;
            }
            set
            {
                // Same sequence as DisableX, applied to the Y axis.
                this.disableY = value;
                if (this.startPoint != null)
                {
                    this.currentPoint.CopyValuesFrom(this.startPoint + this.translation);
                }
                this.ComputeTranslation(this.currentPoint);
                this.UpdateAxisConstraints();
                if (this.startPoint != null)
                {
                    this.SetCurrentPoint(this.startPoint + this.translation, false);
                }
            }
        }

        public bool DisableZ
        {
            get
            {
                return this.disableZ;
            }
            set
            {
                // Same sequence as DisableX, applied to the Z axis.
                this.disableZ = value;
                if (this.startPoint != null)
                {
                    this.currentPoint.CopyValuesFrom(this.startPoint + this.translation);
                }
                this.ComputeTranslation(this.currentPoint);
                this.UpdateAxisConstraints();
                if (this.startPoint != null)
                {
                    this.SetCurrentPoint(this.startPoint + this.translation, false);
                }
            }
        }
    }
}
