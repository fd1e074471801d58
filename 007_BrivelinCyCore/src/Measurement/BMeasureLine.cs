using System;
using System.Collections;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;

namespace Brivelin.CyCore.Measurement
{
	/// <summary>
	/// BMeasureLine represents a single measure line of a BMeasure and holds properties of the text.
	/// </summary>
    [Serializable]
    public class BMeasureLine : BaseObject, IChildObject, IChildTextProvider
    {
        #region Constructors/Destructor
        /// <summary>
        /// Standard constructor.
        /// </summary>
        /// <param name="measure">The BMeasure parent.</param>
        /// <param name="view">The view to create line in.</param>
        /// <param name="pt1">The first point of the line.</param>
        /// <param name="pt2">The second point of the line.</param>
        /// <param name="properties">The MeasureProperties object with text properties.</param>
        public BMeasureLine(BMeasure measure, IView view, Vector3 pt1, Vector3 pt2, double height, MeasureProperties properties)
            : base(measure.Document)
        {
            ObjectVersion = 2;
            parent = measure;
            p1 = pt1;
            p2 = pt2;
            this.height = height;
            // The properties are cloned so that this line's own text format, read through
            // OwnProps, is independent of the caller's object. The angle adjustments below go
            // through Props, which belongs to the parent, so they change the parent's text angle.
            MeasureProperties mp = (MeasureProperties)properties.Clone();
            objectProps.Add(mp);
            // Folds a negative text angle into the upper half turn by adding one half turn. For
            // example, -0.5 rad becomes about 2.64 rad.
            if (Props.TextProps.Angle < 0.0)
                Props.TextProps.Angle += Math.PI;
            // Angles in the second quadrant are shifted by another half turn, so that angle ranges
            // from just over PI/2 up to PI end up between 3PI/2 and 2PI. GetAutoAngle later maps
            // that range back to near zero by subtracting 2PI.
            if (Props.TextProps.Angle > Math.PI / 2.0)
            {
                if (Props.TextProps.Angle <= Math.PI)
                    Props.TextProps.Angle += Math.PI;
            }
            objectViewSpecific = parent.IsViewSpecific;
            // Update2D returns early unless the parent is set and the view is 2D. For that reason
            // it must run after the parent is assigned.
            Update2D(view, height);
            drawingPriority = 12;
        }
        /// <summary>
        /// Copy constructor for undo operations.
        /// </summary>
        /// <param name="source">The object to take data from.</param>
        public BMeasureLine(BMeasureLine source)
            : base(source)
        {
            parent = source.parent;
            // The guid is taken from the source's parent, or from the source itself while its
            // parent is not resolved yet, so such a source can be copied as well.
            parentGuid = (source.parent != null) ? source.parent.ObjectGuid : source.parentGuid;
            p1 = (Vector3)source.p1.Clone();
            p2 = (Vector3)source.p2.Clone();
            height = source.height;
            drawingPriority = 12;
        }
        //---------------------------------------------------------------------
        /// <summary>
		/// Serializable constructor.
		/// </summary>
		/// <param name="info">The SerializationInfo object.</param>
		/// <param name="context">The StreamingContext object.</param>
		protected BMeasureLine(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // After loading, only the guid is known. The parent is resolved later in Insert2DRep
            // or OnReconstructReferences.
            this.parent = null;
            this.parentGuid = (Guid)info.GetValue("ParentGuid", typeof(Guid));
            this.p1 = (Vector3)info.GetValue("P1", typeof(Vector3));
            this.p2 = (Vector3)info.GetValue("P2", typeof(Vector3));
        }
        //---------------------------------------------------------------------
        /// <summary>
        /// Returns a copy of this BMeasure.
        /// </summary>
        public override object Clone()
        {
            BMeasureLine copy = new BMeasureLine(this);
            // A clone gets a new identity, while an undo copy made through CloneUndo keeps the
            // source guid so it can replace the original.
            copy.objectGuid = Guid.NewGuid();
            return copy;
        }
        //---------------------------------------------------------------------
        /// <summary>
		/// Serialization data.
		/// </summary>
		/// <param name="info">The SerializationInfo object.</param>
		/// <param name="context">The StreamingContext object.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // A line whose parent is not resolved is saved with its known parent guid, which is
            // empty for a detached line. OnReconstructReferences treats an empty value as "no parent".
            if (parent == null)
                info.AddValue("ParentGuid", parentGuid);
            else
                info.AddValue("ParentGuid", parent.ObjectGuid);
            info.AddValue("P1", this.p1);
            info.AddValue("P2", this.p2);
        }
        //---------------------------------------------------------------------
        #endregion
        //---------------------------------------------------------------------
        #region Public methods and properties
        /// <summary>
        /// Gets the parent if available .
        /// </summary>
        public IBaseObject Parent { get { return parent; } }
        public Vector3 GetAutoPosition(int childTextIndex)
        {
            // lineMidPoint is set only in Insert2DRep. Before the first 2D insertion, the midpoint
            // of the unshifted measured points is used instead.
            if (lineMidPoint != null)
                return lineMidPoint;
            else
                return p1.MidPoint(p2);
        }
        /// <summary>
        /// Gets teh automatically calculaed text for the specified indx.
        /// </summary>
        /// <returns>The text.</returns>
        public string GetAutoText(int childTextIndex)
        {
            double length = 0.0;
            // Index 0 formats the segment length and index 1 formats the offset height. Any other
            // index formats zero.
            switch (childTextIndex)
            {
                case 0:
                    // The length of teh line
                    length = (p2 - p1).Length;
                    break;
                case 1:
                    // The distance between the line and the measured object
                    length = height;
                    break;
            }
            return OwnProps.GetFormatedText(length);
        }
        /// <summary>
        /// Returns the auto angle.
        /// </summary>
        /// <param name="childTextIndex"></param>
        /// <returns></returns>
        public double GetAutoAngle(int childTextIndex)
        {
            // constNaN is a sentinel meaning no view direction has been computed yet. After
            // Insert2DRep, the screen angle of the segment is used.
            if (lineAngle != constNaN)
                return lineAngle;
            else
            {
                double angle = 0.0;
                if (parent != null)
                {
                    angle = Props.TextProps.Angle;
                    // Brings the stored angle into roughly the range (-PI/2, PI/2] so the label
                    // reads left to right. For example, 5.5 rad becomes about -0.78 rad, and 2.0
                    // rad becomes about -1.14 rad.
                    if (angle >= 3.0 * Math.PI / 2.0 && angle <= 2.0 * Math.PI)
                        angle = angle - 2.0 * Math.PI;
                    else if (angle < -Math.PI / 2.0 || Util.NearEqual(angle, -Math.PI / 2.0))
                        angle = angle + Math.PI;
                    else if (angle > Math.PI / 2.0)
                        angle = angle - Math.PI;
                }
                return angle;
            }
        }
        /// <summary>
        /// Returns the auto alignment for the specified index.
        /// </summary>
        /// <param name="childTextIndex">The index/</param>
        /// <returns>The horizontal alignment.</returns>
        public HAlignment GetAutoHAlign(int childTextIndex)
        {
            return HAlignment.Center;
        }
        /// <summary>
        /// Returns the auto alignment for the specified index.
        /// </summary>
        /// <param name="childTextIndex">The index/</param>
        /// <returns>The vertical alignment.</returns>
        public VAlignment GetAutoVAlign(int childTextIndex)
        {
            VAlignment alignment = VAlignment.Bottom;
            MeasureProperties props = Props;
            if (props == null)
                return alignment;
            // The length label sits above the line by default. The height label is placed one step
            // lower than the length label, so the two labels stack without overlapping.
            switch (childTextIndex)
            {
                case 0:
                    if (props.TextBehavior == Measurement.TextBehavior.Middle)
                        alignment = VAlignment.Center;
                    if (props.TextBehavior == Measurement.TextBehavior.Bottom)
                        alignment = VAlignment.Top;
                    break;
                case 1:
                    alignment = VAlignment.Top;
                    if (props.TextBehavior == Measurement.TextBehavior.Bottom)
                        alignment = VAlignment.Center;
                    break;
            }
            return alignment;
        }
        /// <summary>
        /// Sets a new parent.
        /// </summary>
        /// <param name="measure">The parent measure object.</param>
        public void SetParent(BMeasure measure)
        {
            // A null parent is ignored, so the existing link is kept.
            if (measure == null)
                return;
            parent = measure;
            parentGuid = parent.ObjectGuid;
        }
        /// <summary>
        /// Disconnects the object from all references.
        /// </summary>
        public void Disconnect()
        {
            RemoveReferenceTo(parent);
        }
        #endregion
        //---------------------------------------------------------------------
        #region Private/Internal members and properties
        /// <summary>
        /// Updates the text.
        /// </summary>
        /// <param name="view">The current active view.</param>
        /// <param name="distance">The distance between the 3D measure points and the measure object.</param>
        private void Update2D(IView view, double distance)
        {
            if (parent == null)
                return;
            ViewMan2D viewMan = view.ViewMap.ViewMan as ViewMan2D;
            if (viewMan == null)
                return;
            TextProperties tp = new TextProperties(Props.TextProps);
            TextProperties tp1 = new TextProperties(Props.TextProps);
            Vector2 pt1 = new Vector2(viewMan.WCtoViewManC(this.p1));
            Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));

            // The segment is offset sideways by the parent's Distance in view coordinates, either
            // to the left or to the right depending on OnLeftSide. Insert2DRep and GetPoly2D
            // repeat this same offset.
            Vector2 right = pt2.SubtractNormalized(pt1);
            if (parent.OnLeftSide)
                right.Perpendicular();
            else
                right.PerpendicularRight();
            pt1 = pt1.AddedToPoint(parent.Distance, right);
            pt2 = pt2.AddedToPoint(parent.Distance, right);

            Vector3 newP1 = viewMan.ViewManCtoWC(new Vector3(pt1));
            Vector3 newP2 = viewMan.ViewManCtoWC(new Vector3(pt2));

            Vector3 mid = newP1.MidPoint(newP2);

            // The length label is created here only to measure its width. In scaled text the width
            // is already in view units; otherwise it is multiplied by the view scale.
            BMeasureText text = new BMeasureText(this.Document, this, view, tp, 0);
            if (tp.TextData.Scaled)
            {
                labelWidth = text.RectWidth;
            }
            else
            {
                labelWidth = (viewMan.Scale * (double)text.RectWidth);
            }
            // A height label exists only when the distance is positive. A height of zero or less
            // produces no second text.
            if (distance > 0)
            {
                // are we interested int he height value?
                BMeasureText text1 = new BMeasureText(this.Document, this, view, tp1, 1);
                if (Props.TextBehavior == Measurement.TextBehavior.Middle)
                {
                    // in this case move the text so that it is centered above the (replaced) dimension line, taking its height into account
                    Vector2 pt = new Vector2(viewMan.WCtoViewManC(mid));
                    Vector2 l1 = new Vector2(viewMan.WCtoViewManC(newP1));
                    Vector2 l2 = new Vector2(viewMan.WCtoViewManC(newP2));
                    Vector2 left = l2.SubtractNormalized(l1).PerpendicularedRight();
                    // Moves the midpoint off the dimension line by one text height, scaled to the
                    // view, so that the height label clears a length label centred on the line.
                    pt = pt.AddedToPoint((tp1.TextData.Scaled ? (double)text1.RectHeight : viewMan.Scale * (double)text1.RectHeight), left);
                    mid = viewMan.ViewManCtoWC(new Vector3(pt));
                }
                text1.Transformation.Reset();
                text1.Transformation.MoveTo(mid);
            }
        }
        /// <summary>
        /// Inserts the main line.
        /// </summary>
        private void Update2D(ViewMan2D viewMan, Vector3 newP1, Vector3 newP2)
        {
            if (viewMan == null || parent == null)
                return;
            ViewManSection viewManSection = viewMan as ViewManSection;
            Vector3 left = new Vector3(newP1);
            Vector3 right = new Vector3(newP2);
            Vector3 delta = right - left;
            double trans = delta.Normalize();
            Vector2 pt1 = new Vector2(viewMan.WCtoViewManC(newP1));
            Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(newP2));			
            Vector2 direction = pt2.SubtractNormalized(pt1);
            Vector2 centerpt = pt1.MidPoint(pt2);

            // Only the first segment of the chain is extended past its start, and only the last
            // segment past its end. Inner segments meet their neighbours without any overshoot.
            if (parent.Lines.IndexOf(this) == 0)
                left = left + Props.ExtensionLength * delta.Inverted();

            if (parent.Lines.IndexOf(this) == parent.Lines.Count - 1)
                right = right + Props.ExtensionLength * delta;

            // In Middle mode a gap is left around the centre for the label. The gap is half the
            // label width plus 0.1 on each side, so the line never crosses the text.
            if (Props.TextBehavior == TextBehavior.Middle)
            {
                Vector3 left1 = viewMan.ViewManCtoWC(new Vector3(centerpt.AddedToPoint((labelWidth / 2.0 + 0.1), direction.Inverted())));
                Vector3 right1 = viewMan.ViewManCtoWC(new Vector3(centerpt.AddedToPoint((labelWidth / 2.0 + 0.1), direction)));
                // Both branches currently insert the same segments. Section views use the no-clip
                // insert so the dimension line is not cut by the section.
                if (parent.LinesBounded)
                {
                    if (viewManSection != null)
                    {
                        viewManSection.InsertLineSegmentNoClip(this, left, left1, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                        viewManSection.InsertLineSegmentNoClip(this, right1, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                    }
                    else
                    {
                        viewMan.InsertLineSegment(this, left, left1, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                        viewMan.InsertLineSegment(this, right1, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                    }
                }
                else
                {
                    if (viewManSection != null)
                    {
                        viewManSection.InsertLineSegmentNoClip(this, left, left1, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                        viewManSection.InsertLineSegmentNoClip(this, right1, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                    }
                    else
                    {
                        viewMan.InsertLineSegment(this, left, left1, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                        viewMan.InsertLineSegment(this, right1, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                    }
                }
            }
            else
            {
                if (parent.LinesBounded)
                {
                    if (viewManSection != null)
                        viewManSection.InsertLineSegmentNoClip(this, left, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                    else
                        viewMan.InsertLineSegment(this, left, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                }
                else
                {
                    if (viewManSection != null)
                        viewManSection.InsertLineSegmentNoClip(this, left, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                    else
                        viewMan.InsertLineSegment(this, left, right, Props.LineProps, V2DObjectBehaviorFlags.Visible);
                }
            }
        }
        /// <summary>
        /// Inserts the guide lines.
        /// </summary>
        private void UpdateGL(ViewMan2D viewMan, Vector3 newP1, Vector3 newP2)
        {
            if (viewMan == null || parent == null)
                return;
            ViewManSection viewManSection = viewMan as ViewManSection;
            Vector2 pt1 = new Vector2(viewMan.WCtoViewManC(newP1));
            Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(newP2));
            Vector2 direction = pt2.SubtractNormalized(pt1);

            // The tick mark is drawn perpendicular to the line through each end point, with a
            // total length of GuideLength centred on the point.
            Vector3 la1 = viewMan.ViewManCtoWC(new Vector3(pt1.AddedToPoint((Props.GuideLength / 2.0), direction.PerpendicularedRight())));
            Vector3 la2 = viewMan.ViewManCtoWC(new Vector3(pt1.AddedToPoint((Props.GuideLength / 2.0), direction.Perpendiculared())));
            if (viewManSection != null)
                viewManSection.InsertLineSegmentNoClip(this, la1, la2, Props.GuideLineProps, V2DObjectBehaviorFlags.Visible);
            else
                viewMan.InsertLineSegment(this, la1, la2, Props.GuideLineProps, V2DObjectBehaviorFlags.Visible);

            la1 = viewMan.ViewManCtoWC(new Vector3(pt2.AddedToPoint((Props.GuideLength / 2.0), direction.PerpendicularedRight())));
            la2 = viewMan.ViewManCtoWC(new Vector3(pt2.AddedToPoint((Props.GuideLength / 2.0), direction.Perpendiculared())));
            if (viewManSection != null)
                viewManSection.InsertLineSegmentNoClip(this, la1, la2, Props.GuideLineProps, V2DObjectBehaviorFlags.Visible);
            else
                viewMan.InsertLineSegment(this, la1, la2, Props.GuideLineProps, V2DObjectBehaviorFlags.Visible);
        }
        /// <summary>
        /// Inserts the margin lines.
        /// </summary>
        private void UpdateML(ViewMan2D viewMan, Vector3 newP1, Vector3 newP2)
        {
            if (viewMan == null || parent == null)
                return;
            ViewManSection viewManSection = viewMan as ViewManSection;
            Vector2 pt1 = new Vector2(viewMan.WCtoViewManC(newP1));
            Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(newP2));
            Vector2 direction = pt2.SubtractNormalized(pt1);

            if (Props.MarginStyle == MarginStyle.Slash)
            {
                // Builds a direction at 45 degrees between the line and its perpendicular, because
                // equal steps along both are added. The margin mark is MarginLength long and
                // centred on the end point along that diagonal.
                Vector2 afterRotateEx = pt1.AddedToPoint(Props.GuideLength / 2.0, direction).AddedToPoint(Props.GuideLength / 2.0, direction.Perpendiculared()).SubtractNormalized(pt1);
                Vector3 currentP1 = viewMan.ViewManCtoWC(new Vector3(pt1.AddedToPoint(Props.MarginLength / 2.0, afterRotateEx)));
                Vector3 currentP2 = viewMan.ViewManCtoWC(new Vector3(pt1.AddedToPoint((Props.MarginLength / 2.0), afterRotateEx.Inverted())));
                if (viewManSection != null)
                    viewManSection.InsertLineSegmentNoClip(this, currentP1, currentP2, Props.MarginLineProps, V2DObjectBehaviorFlags.Visible);
                else
                    viewMan.InsertLineSegment(this, currentP1, currentP2, Props.MarginLineProps, V2DObjectBehaviorFlags.Visible);

                afterRotateEx = pt2.AddedToPoint(Props.GuideLength / 2.0, direction).AddedToPoint(Props.GuideLength / 2.0, direction.Perpendiculared()).SubtractNormalized(pt2);
                currentP1 = viewMan.ViewManCtoWC(new Vector3(pt2.AddedToPoint(Props.MarginLength / 2.0, afterRotateEx)));
                currentP2 = viewMan.ViewManCtoWC(new Vector3(pt2.AddedToPoint((Props.MarginLength / 2.0), afterRotateEx.Inverted())));
                if (viewManSection != null)
                    viewManSection.InsertLineSegmentNoClip(this, currentP1, currentP2, Props.MarginLineProps, V2DObjectBehaviorFlags.Visible);
                else
                    viewMan.InsertLineSegment(this, currentP1, currentP2, Props.MarginLineProps, V2DObjectBehaviorFlags.Visible);
            }
            else
            {
                // For the circle style, each end point gets a circle of diameter MarginLength,
                // approximated by 32 segments and drawn without fill.
                Poly2 lc1 = new Circle2(pt1, Props.MarginLength / 2.0).Discretize(32);

                if (viewManSection != null)
                    viewManSection.InsertPoly2ExNoClip(this, new Poly2Ex(lc1), Props.MarginLineProps, FillProperties.Empty, V2DObjectBehaviorFlags.Visible);
                else
                    viewMan.InsertPoly2Ex(this, new Poly2Ex(lc1), Props.MarginLineProps, FillProperties.Empty, V2DObjectBehaviorFlags.Visible);

                Poly2 lc2 = new Circle2(pt2, Props.MarginLength / 2.0).Discretize(32);
                if (viewManSection != null)
                    viewManSection.InsertPoly2ExNoClip(this, new Poly2Ex(lc2), Props.MarginLineProps, FillProperties.Empty, V2DObjectBehaviorFlags.Visible);
                else
                    viewMan.InsertPoly2Ex(this, new Poly2Ex(lc2), Props.MarginLineProps, FillProperties.Empty, V2DObjectBehaviorFlags.Visible);
            }
        }
        /// <summary>
        /// Decides whether the part is mutable.
        /// </summary>
        /// <param name="modification">The desired modifiation.</param>
        /// <returns>True if the measure can be modified.</returns>
        public override bool IsMutableBy(Modifications modification)
        {
            // Mutability is always decided by the parent, so a line without a parent throws here.
            return parent.IsMutableBy(modification);
        }
        /// <summary>
        /// Updates the parent.
        /// </summary>
        /// <param name="eventArgs">Additional data for the event.</param>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            // Only moves of this line's own parent are handled.
            if (parent != eventArgs.Sender)
                return;
            BaseObjectEventDescription desc = eventArgs.Description;
            if (desc == BaseObjectEventDescription.ObjectMoved)
            {
                // Updates are accumulated while the line is removed and re-inserted. View managers
                // are re-enabled only if this call was the one that disabled them.
                bool started = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
                try
                {
                    this.Document.ViewManRemove(this, false);
                    this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.ObjectMoved, eventArgs.Data as Vector3, true);
                    this.Document.ViewManInsert(this, false);
                }
                finally
                {
                    if (started)
                        this.Document.EnableAllViewMans(true);
                }
            }
        }
        /// <summary>
        /// Performs a move operation.
        /// </summary>
        /// <param name="translation">The translation vector.</param>
        /// <param name="createUndoEntry">True if an undo entry should be created.</param>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            // The undo copy must be taken before the points are translated, so that it holds the
            // prior state.
            if (createUndoEntry)
                this.Document.DocUndoManager.AddElement(this);
            this.p1.Translate(translation);
            this.p2.Translate(translation);
        }
        /// <summary>
        /// Performs a rotation operation.
        /// </summary>
        /// <param name="center">The rotation center.</param>
        /// <param name="axis">The rotation axis.</param>
        /// <param name="angle">The rotation angle.</param>
        /// <param name="createUndoEntry">True if an undo entry should be created.</param>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {

        }
        /// <summary>
        /// Performs a mirror/reflection operation on the object.
        /// </summary>
        /// <param name="center">The center of the mirror.</param>
        /// <param name="axis">The mirror axis.</param>
        /// <param name="createUndoEntry">True if an undo entry should be created.</param>
        public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
        {

        }
        /// <summary>
        /// Performs the mirror operation.
        /// </summary>
        /// <param name="plane">The plane where we want the mirror.</param>
        /// <param name="createUndoEntry">True if an undo entry should be created.</param>
        public override void Mirror(Plane plane, bool createUndoEntry)
        {

        }
        /// <summary>
        /// Performs a transformation on the object with a Matrix4.
        /// </summary>
        /// <param name="matrix">The transformation matrix.</param>
        /// <param name="createUndoEntry">True if an undo entry should be created.</param>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {

        }
        /// <summary>
        /// Generates the two dimensional representation for the specified view.
        /// </summary>
        /// <param name="viewMan">View to create the 2D dimension line.</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            if (parent == null)
                parent = (BMeasure)this.Document.FindBaseObjectByGuid(parentGuid);
            if (parent == null)
                return;
            // The line is drawn only in views whose view-specific preference matches the parent's.
            if ((viewMan.PrefersViewSpecific && !parent.IsViewSpecific || !viewMan.PrefersViewSpecific && parent.IsViewSpecific))
                return;
            Vector2 pt1 = new Vector2(viewMan.WCtoViewManC(this.p1));
            Vector2 pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));
            Vector2 direction = pt2.SubtractNormalized(pt1);
            // lineAngle is recorded before the visibility and duplicate checks. This means text
            // angles follow the current view even when the line itself is skipped.
            lineAngle = direction.Angle;
            if (!viewMan.ViewVisibilities.IsObjectVisible(parent))
                return;
            if (viewMan.ObjectV2DDictionary.ContainsKey(this))  // already inserted in this view
                return;
            pt1 = new Vector2(viewMan.WCtoViewManC(this.p1));
            pt2 = new Vector2(viewMan.WCtoViewManC(this.p2));
            // A segment whose points coincide in this view has no direction, so it is not drawn.
            if (pt1.NearEqual(pt2))
                return;
            Vector2 right = pt2.SubtractNormalized(pt1);
            if (parent.OnLeftSide)
                right.Perpendicular();
            else
                right.PerpendicularRight();
            pt1 = pt1.AddedToPoint(parent.Distance, right);
            pt2 = pt2.AddedToPoint(parent.Distance, right);

            Vector3 newP1 = viewMan.ViewManCtoWC(new Vector3(pt1));
            Vector3 newP2 = viewMan.ViewManCtoWC(new Vector3(pt2));
            this.lineMidPoint = newP1.MidPoint(newP2);
            // The midpoint is stored for label placement before the main line, the tick marks and
            // the end marks are inserted.
            Update2D(viewMan, newP1, newP2);
            UpdateGL(viewMan, newP1, newP2);
            UpdateML(viewMan, newP1, newP2);
        }
        /// <summary>
        /// Generates the three dimensional representation for the specified view.
        /// </summary>
        /// <param name="viewMan">ViewMan3D to create the 3D dimension representation</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {

        }
        /// <summary>
        /// Returns the polygon.
        /// </summary>
        /// <param name="viewMan">The viewman with the wanted data.</param>
        /// <returns>A Poly2 instance of the Poly2D representation.</returns>
        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            // The offset outline is returned only for top views that have a parent. All other
            // cases fall back to the base polygon.
            if (viewMan is ViewManTopView)
            {
                if (parent != null)
                {
                    Matrix4 invV = viewMan.ViewPlane.CreateInverseMatrix();
                    Vector2 pt1 = new Vector2(p1.Transformed(invV));
                    Vector2 pt2 = new Vector2(p2.Transformed(invV));
                    Vector2 right = pt2.SubtractNormalized(pt1);
                    if (parent.OnLeftSide)
                        right.Perpendicular();
                    else
                        right.PerpendicularRight();
                    pt1 = pt1.AddedToPoint(parent.Distance, right);
                    pt2 = pt2.AddedToPoint(parent.Distance, right);
                    Poly2 poly = new Poly2();
                    poly.Points.Add(pt1);
                    poly.Points.Add(pt2);
                    return poly;
                }
            }
            return base.GetPoly2D(viewMan);
        }        
        /// <summary>
        /// Gets or sets the highlighting state.
        /// </summary>
        public override bool IsHighlighted
        {
            get
            {
                // A line shows as highlighted whenever its parent is highlighted.
                if (parent != null)
                    return (parent.IsHighlighted == true) ? true : base.IsHighlighted;
                return base.IsHighlighted;
            }
            set { base.IsHighlighted = value; }
        }

        /// <summary>
        /// Called by the document when document wide notifications occur.
        /// </summary>
        /// <param name="eventArgs">Container for the event data.</param>
        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);
            switch (eventArgs.Description)
            {
                // When the document is removed or undo changes, the line unhooks from its parent
                // and removes itself without creating an undo entry.
                case BaseObjectEventDescription.ObjectDocRemoved:
                    RemoveReferenceTo(parent);
                    this.Document.Remove(this, Document.UndoMode.None);
                    break;
                case BaseObjectEventDescription.ObjectUndoChanged:
                    RemoveReferenceTo(parent);
                    this.Document.Remove(this, Document.UndoMode.None);
                    break;
            }
        }
        /// <summary>
        /// Called by the DocUndoManager to create a new undo entry.
        /// Usually this is a copy of the original object in its pre-changed state.
        /// </summary>
        /// <returns>Copy of this.</returns>
        public override object CloneUndo()
        {
            return new BMeasureLine(this);
        }
        /// <summary>
        /// Called by the DocUndoManager or the PartManager after an undo/redo operation.
        /// This should reestablish the references (parent, children) by searching them in the Document by it's guid.
        /// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            if (parentGuid == Guid.Empty)
                parent = null;
            else
            {
                // After undo or redo, the line re-registers itself in its parent's Lines list.
                parent = this.objectDocument.FindBaseObjectByGuid(parentGuid) as BMeasure;
                if (parent != null)
                {
                    int index = parent.Lines.Add(this);
                }
            }
        }
        /// <summary>
        /// Called after the Deserialization ended.
        /// </summary>
        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
            bool equal = p1.NearEqual(p2);
        }
        /// <summary>
        /// Called to present a dialog on the object, e.g. through a right click with the mouse.
        /// </summary>
        public override IList PreparePageDialog(CyGUI.Base.CyDialogPageArgs args)
        {
            if (args.PageDialog == null)
                return null;
            ((System.Windows.Forms.Control)args.PageDialog).Text = ResourceHelper.GetString("CyCoreAutoDimensioning");
            IList pages = AddDialogPages(args);
            args.PageDialog.DataEventHandling = PageEventHandlingType.AllPages;
            return pages;
        }
        public Guid ParentGuid { get { return parentGuid; } }
        public Vector3 P1 { get { return this.p1; } }
        public Vector3 P2 { get { return this.p2; } }
        /// <summary>
        /// Props is shared with the parent and is null when there is no parent. OwnProps is this
        /// line's own copy.
        /// </summary>
        public MeasureProperties Props
        {
            get
            {
                if (parent != null)
                {
                    return parent.Props;
                }
                return null;
            }
        }
        public MeasureProperties OwnProps
        {
            get
            {
                return objectProps.GetTypedObject(typeof(MeasureProperties)) as MeasureProperties;
            }
        }
        #endregion
        //---------------------------------------------------------------------
        #region Private members
        private BMeasure parent;
        private Guid parentGuid;
        private readonly Vector3 p1;
        private readonly Vector3 p2;
        private Vector3 lineMidPoint;
        private double labelWidth;
        private readonly double height;
        /// <summary>
        /// Sentinel value marking lineAngle as not yet computed. GetAutoAngle compares against it.
        /// </summary>
        private const double constNaN = -4711;
        private double lineAngle = constNaN;
        #endregion
    }
}
