/*
 * Provides a base tool that can run nested inside another tool, plus a rectangle-on-plane tool
 * built on a universal 3D tool. The lifecycle overrides (activate, deactivate, data received,
 * finish) call the base implementation first and then raise the matching event; if no one has
 * subscribed, the event is not raised and a warning is logged instead. The snap helpers read the
 * inherited snap info and current point to find the element under the cursor or a reference plane.
 * In a 3D view they walk the snap data; in a 2D view they use line snaps or object detection. An
 * optional type list, copied in by the first constructor, filters which element types the snap
 * helpers accept. The rectangle tool uses its first click to choose a reference plane and later
 * clicks to set the two corners.
 */
using System;
using System.Drawing;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using global::DortaRo.Elements;
using global::DortaRo.Elements.BarElements;

namespace DortaRo.Common.Tools
{
    /// <summary>
    /// Carries one arbitrary payload to tool event handlers; the lifecycle overrides in this class
    /// always pass null as the payload.
    /// </summary>
    public class ToolEventSenderArgs
    {
        public Object data;

        public ToolEventSenderArgs(Object data)
        {
            this.data = data;
        }

    }

    public class CadToolNestable : Tool
    {
        #region Handler
        /// <summary>
        /// The four delegate types share one signature; separate types keep the handler lists of
        /// each event apart.
        /// </summary>
        public delegate void OnFinishEventHandler(object sender, ToolEventSenderArgs args);
        public delegate void OnActivateEventHandler(object sender, ToolEventSenderArgs args);
        public delegate void OnDeactivateEventHandler(object sender, ToolEventSenderArgs args);
        public delegate void OnDataReceivedEventHandler(object sender, ToolEventSenderArgs args);
        #endregion

        /// <summary>
        /// Defaults to true and is only read or written through IsCursor in this class.
        /// </summary>
        private bool isCursor_ = true;

        public bool IsCursor
        {
            get { return isCursor_; }
            set { isCursor_ = value; }
        }

        /// <summary>
        /// The selection count drives both MultiSelect and c_; this class never changes it itself.
        /// </summary>
        private int selCount_;
        public int SelectionCount
        {
            get { return selCount_; }
            set { selCount_ = value; }
        }

        private bool zISelectionActive_;
        public bool ShiftSelectionActive
        {
            get { return zISelectionActive_; }
            set { zISelectionActive_ = value; }
        }

        /// <summary>
        /// True for any count other than one, including zero: a count of 0 gives true, 1 gives
        /// false and 3 gives true.
        /// </summary>
        protected bool MultiSelect
        {
            get
            {
                if (SelectionCount == 1) return false;
                else return true;
            }
        }
        /// <summary>
        /// True only when SelectionCount is exactly 0, so it and MultiSelect are both true for an
        /// empty selection.
        /// </summary>
        internal bool c_
        {
            get
            {
                if (SelectionCount == 0) return true;
                return false;
            }
        }
        /// <summary>
        /// Not read in this class; it is a settable step counter for subclasses or callers.
        /// </summary>
        private int step_;
        public int Step
        {
            get { return step_; }
            set { step_ = value; }
        }

        #region FeldDaten
        /// <summary>
        /// A plain settable reference that this class never assigns or reads itself.
        /// </summary>
        private CadToolNestable parent_;
        public CadToolNestable Parent
        {
            get { return parent_; }
            set { parent_ = value; }
        }
        /// <summary>
        /// Stays null unless the first constructor gets a non-null list. Null means no type filter:
        /// the 3D snap paths then accept any matching element, and the 2D paths detect
        /// BarNcBaseElement.
        /// </summary>
        private TypeList selTypeList_;
        protected TypeList SelTypeList
        {
            get { return selTypeList_; }
        }

        /// <summary>
        /// In zI aufgerufenes Tool.
        /// </summary>
        private Tool calledTool_;
        public Tool CalledTool
        {
            get { return calledTool_; }
            set { calledTool_ = value; }
        }
        /// <summary>
        /// Backing delegates behind the custom event accessors below; the Fire methods invoke them
        /// directly.
        /// </summary>
        private OnFinishEventHandler onFinish_;
        private OnActivateEventHandler onActivate_;
        private OnDeactivateEventHandler onDeactivate_;
        private OnDataReceivedEventHandler onDataReceived_;
        #endregion

        #region EventTrigger
        public event OnFinishEventHandler onFinish
        {
            add { onFinish_ += value; }
            remove { onFinish_ -= value; }
        }
        public event OnActivateEventHandler onActivate
        {
            add { onActivate_ += value; }
            remove { onActivate_ -= value; }
        }
        public event OnDeactivateEventHandler onDeactivate
        {
            add { onDeactivate_ += value; }
            remove { onDeactivate_ -= value; }
        }
        public event OnDataReceivedEventHandler onDataReceived
        {
            add { onDataReceived_ += value; }
            remove { onDataReceived_ -= value; }
        }

        public delegate void OnSelectedObjectEventHandler(object sender, ToolEventSenderArgs args);
        private OnSelectedObjectEventHandler onSelectedObject_;
        public event OnSelectedObjectEventHandler OnSelectedObject
        {
            add { onSelectedObject_ += value; }
            remove { onSelectedObject_ -= value; }
        }

        /// <summary>
        /// Does nothing when there are no subscribers, whereas the private Fire methods log a
        /// warning in that case.
        /// </summary>
        public void FireOnSelectedObject(object sender, ToolEventSenderArgs args)
        {
            if (onSelectedObject_ != null) onSelectedObject_(sender, args);
        }

        /// <summary>
        /// Each private Fire method logs a warning from the same resource string and returns when
        /// its delegate has no handlers; otherwise it invokes them synchronously.
        /// </summary>
        private void FireOnFinish(Object o, ToolEventSenderArgs args)
        {
            if (onFinish_ == null) {
                Logging.Log(this, ResourceHelper.GetString("Common.Tools.CadToolNestable.EventCanNotBeFired"), LoggingType.Warning);
                return;
            }
            onFinish_(o, args);
        }

        private void FireOnActivate(Object o, ToolEventSenderArgs args)
        {
            if (onActivate_ == null) {
                Logging.Log(this, ResourceHelper.GetString("Common.Tools.CadToolNestable.EventCanNotBeFired"), LoggingType.Warning);
                return;
            }
            onActivate_(o, args);
        }

        private void FireOnDeactivate(Object o, ToolEventSenderArgs args)
        {
            if (onDeactivate_ == null) {
                Logging.Log(this, ResourceHelper.GetString("Common.Tools.CadToolNestable.EventCanNotBeFired"), LoggingType.Warning);
                return;
            }
            onDeactivate_(o, args);
        }

        private void FireOnDataReceived(Object o, ToolEventSenderArgs args)
        {
            if (onDataReceived_ == null) {
                Logging.Log(this, ResourceHelper.GetString("Common.Tools.CadToolNestable.EventCanNotBeFired"), LoggingType.Warning);
                return;
            }
            onDataReceived_(o, args);
        }
        #endregion

        #region Konstruktoren
        /// <summary>
        /// Always uses exclusive mode. The selection type list is copied element by element into a
        /// new TypeList, so later changes to the caller's list do not change the filter. The flags
        /// are set to Universal2D and the working-plane restriction is turned off.
        /// </summary>
        public CadToolNestable(Document doc, BFoil foil, string undoText, Tool calledTool, Cursor cursor, TypeList SelObjTypeList)
            : base(doc, foil, undoText, cursor, Tool.ExclusiveMode.Exclusive)
        {
            this.calledTool_ = calledTool;
            if (SelObjTypeList != null) {
                selTypeList_ = new TypeList();
                foreach (Type t in SelObjTypeList) {
                    selTypeList_.Add(t);
                }
            }
            this.flags = ToolFlags.Universal2D;
            this.restrictToWorkingPlane = false;
        }

        /// <summary>
        /// Leaves calledTool_ and selTypeList_ null and keeps whatever flags and plane restriction
        /// the base constructor sets.
        /// </summary>
        public CadToolNestable(Document doc, BFoil foil, string undoText, Cursor cursor, Tool.ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
        }
        #endregion

        #region Accesor
        /// <summary>
        /// Has two paths. In a 3D view with non-empty snap info, the first snapped object whose
        /// root resolves to a BarNcBaseElement passing the filter is returned. If none qualifies,
        /// it returns null without trying 2D detection. Any exception is logged as fatal with its
        /// stack trace and yields null.
        /// </summary>
        public BarNcBaseElement SnapBarComponents(Vector3 point)
        {
            try {
                SnapInfo snapInfo = this.snapInfo;
                if (snapInfo != null) {
                    if (snapInfo.Count > 0) {
                        // Control falls through to 2D detection when snap info is missing or
                        // empty, or when the current view is not 3D.
                        if (this.CurrentViewMap is ViewMap3D) {
                            foreach (SnapData snD in snapInfo) {
                                if (snD.SnapObject3D != null) {
                                    // The root's GUID is looked up, not the snapped sub-object's
                                    // own, before casting.
                                    BarNcBaseElement snappedObject = this.Document.FindBaseObjectByGuid(
                                        snD.SnapObject3D.Root.GUID) as BarNcBaseElement;
                                    if (snappedObject != null) {
                                        if (this.SelTypeList == null) {
                                            return snappedObject;
                                        }
                                        else if (this.SelTypeList.IndexOf(snappedObject.GetType()) >= 0) {
                                            return snappedObject;
                                        }
                                    }
                                }
                            }
                            return null;
                        }
                    }
                }

                // Uses the application's active view map rather than this.CurrentViewMap, and
                // gives up unless that map is 2D.
                ViewMap2D vm = Brivelin.CyCore.Application.ActiveViewMap as ViewMap2D;
                if (vm == null) return null;

                // Detection is limited to BarNcBaseElement when there is no filter, and otherwise
                // to every type in the filter.
                ObjectDetectionArgs odargs = new ObjectDetectionArgs();
                if (this.SelTypeList == null) {
                    odargs.IncludeTypes.Add(typeof(BarNcBaseElement));
                }
                else {
                    foreach (Type t in this.SelTypeList) {
                        odargs.IncludeTypes.Add(t);
                    }
                }

                BaseObjectCollList bos = vm.ObjectsUnderCursor(point, odargs);

                // Only the first detected object is taken; if it is not a BarNcBaseElement, the
                // as-cast yields null.
                if (bos != null)
                    return bos[0] as BarNcBaseElement;

                return null;

            }
            catch (Exception ex) {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Follows the same flow as SnapBarComponents but casts to INcElement. Without a filter,
        /// the 3D path accepts any INcElement, while the 2D path detects only BarNcBaseElement.
        /// </summary>
        public INcElement SnapNcEleComponents(Vector3 point)
        {
            try {
                SnapInfo snapInfo = this.snapInfo;
                if (snapInfo != null) {
                    if (snapInfo.Count > 0) {
                        if (this.CurrentViewMap is ViewMap3D) {
                            foreach (SnapData snD in snapInfo) {
                                if (snD.SnapObject3D != null) {
                                    INcElement snappedObject = this.Document.FindBaseObjectByGuid(
                                        snD.SnapObject3D.Root.GUID) as INcElement;
                                    if (snappedObject != null) {
                                        if (this.SelTypeList == null) {
                                            return snappedObject;
                                        }
                                        else if (this.SelTypeList.IndexOf(snappedObject.GetType()) >= 0) {
                                            return snappedObject;
                                        }
                                    }
                                }
                            }
                            return null;
                        }
                    }
                }

                ViewMap2D vm = Brivelin.CyCore.Application.ActiveViewMap as ViewMap2D;
                if (vm == null) return null;

                ObjectDetectionArgs odargs = new ObjectDetectionArgs();
                if (this.SelTypeList == null) {
                    odargs.IncludeTypes.Add(typeof(BarNcBaseElement));
                }
                else {
                    foreach (Type t in this.SelTypeList) {
                        odargs.IncludeTypes.Add(t);
                    }
                }

                BaseObjectCollList bos = vm.ObjectsUnderCursor(point, odargs);

                // The first detected object is returned only if it implements INcElement;
                // otherwise the result is null.
                if (bos != null)
                    return bos[0] as INcElement;

                return null;


            }
            catch (Exception ex) {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }

        /// <summary>
        /// Anhand des Snapinfos wird die empfohlene Plane und der empfohlene Punkt und Ebene ermittelt.
        /// z.B. dieFläche des SSP`s bzw die WorkingPlane und den interessanten Punkt
        /// </summary>
        /// <returns>refereceplane</returns>
        public virtual PlanePN SnapPlanePN(out object parentObj)
        {
            // Assigned first so that every return, including the exception path, leaves parentObj
            // null unless a plane source was found.
            parentObj = null;
            try {
                //Ziel ist: die erste Punkt, Plane od. Linie holen
                //Punkt funktioniert zur Zeit nicht zuverlässig
                //daher keine Punkte automatisch akzeptieren
                SnapInfo snapInfo = this.snapInfo;
                if (snapInfo == null) return null;

                // In a 2D view only line snaps count. The first snap line, held in view
                // coordinates, is converted to world coordinates. The normal is the line direction
                // crossed with the view ray, so the plane contains both. Example: a line along
                // (1,0,0) and a ray along (0,0,-1) give the normal (0,1,0). This normal is not
                // normalized.
                if (snapInfo.ViewMap is ViewMap2D) {
                    foreach (SnapData snD in snapInfo) {
                        if (snD.SnapLine != null) {
                            // The view ray is taken through the current point after it is
                            // converted to device coordinates.
                            Point screenPoint = this.CurrentViewMap.WCtoDC(currentPoint);
                            Ray r = (this.CurrentViewMap as ViewMapGeo).GetViewRay(screenPoint);
                            ViewMan2D vm = snapInfo.ViewMap.ViewMan as ViewMan2D;
                            if (vm == null) return null;
                            Line3 l3cd = new Line3(new Vector3(snD.SnapLine.p1), new Vector3(snD.SnapLine.p2));
                            Line3 l3wc = vm.ViewManCtoWC(l3cd);
                            Vector3 normal = null;
                            Vector3 lineDir = Vector3.Normalize(l3wc.p2 - l3wc.p1);
                            if (normal == null)
                                normal = Vector3.CrossProduct(lineDir, r.direction);
                            // For a line snap, parentObj receives the world-space line itself
                            // rather than a document object.
                            parentObj = l3wc;
                            return new PlanePN(l3wc.p1, normal, snD);
                        }
                    }
                    // No snap line found in 2D means no plane; plane and guide snaps are not
                    // considered there.
                    return null;
                }

                // Elsewhere, the snap entries are scanned in order: an entry with a plane returns
                // at once, and an entry with only a 3D object is tried as a guide.
                foreach (SnapData snD in snapInfo) {
                    if (snD.SnapPlane != null) {
                        Vector3 normal = snD.SnapPlane.Normal.Clone() as Vector3;
                        Vector3 point = snD.SnapPointWC.Clone() as Vector3;
                        if (snD.SnapObject3D != null) {
                            // parentObj becomes the document object of the snapped object's root,
                            // or stays null if there is no 3D object.
                            parentObj = this.Document.FindBaseObjectByGuid(snD.SnapObject3D.Root.GUID) as BaseObject;
                        }
                        return new PlanePN(point, normal, snD);
                    }
                    else if (snD.SnapObject3D != null) {
                        // The guide lookup uses the snap object's own GUID, not its root's as the
                        // other lookups do.
                        Brivelin.CyCore.Guides.BGuide3D gg =
                            this.Document.FindBaseObjectByGuid(snD.SnapObject3D.GUID) as Brivelin.CyCore.Guides.BGuide3D;
                        if (gg != null) {
                            Vector3 dirLine = Vector3.Normalize(gg.P2 - gg.P1);
                            Vector3 normal = null;
                            // With a reference plane, crossing the guide direction with its normal
                            // gives a plane that contains the guide and stands perpendicular to
                            // the reference plane.
                            if (gg.ReferencePlane != null) {
                                normal = Vector3.CrossProduct(dirLine, gg.ReferencePlane.Normal);
                            }
                            else {
                                // Without a reference plane, the direction is turned 90 degrees in
                                // the xy plane; for example, (1,0,0) becomes (0,1,0), a vertical
                                // plane through the guide. A guide parallel to z gives length 0,
                                // so the normal becomes null.
                                normal = new Vector3(-dirLine.y, dirLine.x, 0);
                                if (normal.Length > 1E-5)
                                    normal.Normalize();
                                else normal = null;
                            }
                            // A degenerate guide ends the search with null; later snap entries are
                            // not examined.
                            if (normal == null) return null;
                            parentObj = gg;
                            return new PlanePN(gg.P1, normal, snD);
                        }
                    }
                }
                return null;
            }
            catch (Exception ex) {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }
        /// <summary>
        /// An empty hook for subclasses to react when a called sub-tool is canceled.
        /// </summary>
        public virtual void SubToolCanceled()
        {
        }

        #endregion

        #region Methoden

        /// <summary>
        /// The default reports that no plane exists at any point; subclasses override it.
        /// </summary>
        public virtual bool IsPlaneExsisting(Vector3 point)
        {
            return false;
        }

        /// <summary>
        /// Builds a 4 by 0.5 rectangle of triangles in a local frame whose origin is the point's
        /// perpendicular foot on the line and whose first axis runs along the line. The frame is
        /// also built from the plane normal and the cross product of the line direction with it.
        /// </summary>
        protected Triangle3List CreateTrianglesFromLine(Line3 l3, PlanePN plane, Vector3 point)
        {
            Triangle3List result = new Triangle3List();

            Vector3 p0 = l3.PerpendicularPoint(point);

            Vector3 xAxe = Vector3.Normalize(l3.p2 - l3.p1);
            Vector3 zAxe = Vector3.CrossProduct(xAxe, plane.Normal);

            Matrix4 coord = new Matrix4();
            coord.SetCoordinateSystem(p0, xAxe, zAxe, plane.Normal);
            coord = Matrix4.RotationX(0, 1) * coord;


            // In local coordinates x runs from -2 to 2 and z from -0.25 to 0.25 at y = 0. The
            // first two triangles split the rectangle along one diagonal and the last two along
            // the other, so each area is covered twice.
            Triangle3 tr3_1 = new Triangle3(new Vector3(-2, 0, -.25),
                                           new Vector3(2, 0, -.25),
                                           new Vector3(2, 0, .25));
            Triangle3 tr3_2 = new Triangle3(new Vector3(2, 0, .25),
                                         new Vector3(-2, 0, .25),
                                         new Vector3(-2, 0, -.25));
            Triangle3 tr3_3 = new Triangle3(new Vector3(2, 0, -.25),
                                            new Vector3(2, 0, .25),
                                            new Vector3(-2, 0, .25));
            Triangle3 tr3_4 = new Triangle3(new Vector3(-2, 0, .25),
                                          new Vector3(2, 0, -.25),
                                          new Vector3(-2, 0, -.25));
            // Each triangle is moved into world space with the same combined frame matrix before
            // it is added.
            tr3_1.Transform(coord);
            tr3_2.Transform(coord);
            tr3_3.Transform(coord);
            tr3_4.Transform(coord);

            int i1 = result.Add(tr3_1);
            int i2 = result.Add(tr3_2);
            int i3 = result.Add(tr3_3);
            int i4 = result.Add(tr3_4);

            return result;
        }

        /// <summary>
        /// gibt einen Punkt, der Bestenfalls auf der Plane liegt, cursorgenau in der Zeichenebene liegt 
        /// </summary>
        /// <param name="distanceInViewdirection">Mindestabstand in Blickrichtung zur Snapplane.</param>
        protected Vector3 GetInterPoint(double distanceInViewdirection)
        {
            //Ziel ist: die erste Punkt, Plane od. Linie holen
            //Punkt funktioniert zur Zeit nicht zuverlässig
            //daher keine Punkte automatisch akzeptieren
            SnapInfo snapInfo = this.snapInfo;
            // Only a 3D view's snap info is used. The first entry with a plane defines the plane,
            // and no later entries are tried.
            if (snapInfo != null) {
                if (snapInfo.ViewMap is ViewMap3D) {
                    for (int i = 0; i < snapInfo.Count; i++) {
                        if (snapInfo[i].SnapPlane != null) {
                            Vector3 normal = snapInfo[i].SnapPlane.Normal.Clone() as Vector3;
                            PlanePN ebene = new PlanePN(snapInfo[i].SnapPointWC.Clone() as Vector3, normal);



                            // The view ray goes through the current cursor point, converted to
                            // device coordinates.
                            Point screenPoint = this.CurrentViewMap.WCtoDC(currentPoint);
                            Ray r = (this.CurrentViewMap as ViewMapGeo).GetViewRay(screenPoint);

                            // The ray is passed as two points, its origin and origin plus
                            // direction, and intersected with the snapped plane.
                            Vector3 inter = ebene.Intersection(r.origin, r.origin + r.direction);
                            if (inter != null) {
                                // The intersection is pushed along the normalized view direction.
                                // Example: an intersection at (0,0,0), a direction of (0,0,-5) and
                                // a distance of 2 give (0,0,-2).
                                return inter + Vector3.Normalize(r.direction) * distanceInViewdirection;
                            }
                            // With no intersection it falls back to a copy of the current point,
                            // as it also does when there is no 3D snap plane.
                            return new Vector3(currentPoint);
                        }
                    }
                }
            }
            return new Vector3(currentPoint);
        }
        #endregion

        public override void ModifyCursorOnReplace(Brivelin.CyCore.IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            // Only a trace message is written after the base behaviour; the cursor itself is left
            // as the base sets it.
            System.Diagnostics.Trace.WriteLine("Derived from cadTool, but cursor not modified");
        }

        /// <summary>
        /// The base finish runs first and its result is returned unchanged; onFinish is raised only
        /// for a finish that was not aborted.
        /// </summary>
        public override Brivelin.CyCore.Tools.Tool.Result Finish(bool aborted)
        {
            Tool.Result result = base.Finish(aborted);

            if (!aborted) {
                ToolEventSenderArgs e = new ToolEventSenderArgs(null);
                this.FireOnFinish(this, e);
            }

            return result;
        }

        public override void OnActivate()
        {
            // The event is raised after base activation, and a warning is logged if no one
            // listens.
            base.OnActivate();
            ToolEventSenderArgs e = new ToolEventSenderArgs(null);
            this.FireOnActivate(this, e);
        }

        public override void OnDeactivate()
        {
            // The event is raised after base deactivation, with the same warning when there are no
            // subscribers.
            base.OnDeactivate();
            ToolEventSenderArgs e = new ToolEventSenderArgs(null);
            this.FireOnDeactivate(this, e);
        }

        public override void OnDataReceived(Tool.Result result)
        {
            // Handlers receive null data rather than the received result, so they must read
            // anything they need from the tool.
            base.OnDataReceived(result);
            ToolEventSenderArgs e = new ToolEventSenderArgs(null);
            this.FireOnDataReceived(this, e);
        }

        /// <summary>
        /// Behandelt das Mausausgangsereignis.
        /// </summary>
        /// <param name="sender">Objekt, das das Ereignis ausgelöst hat.</param>
        /// <param name="e">EventArgs dieses Ereignisses.</param>
        /// <param name="viewMap">Ansichtsdatenclass.</param>
        /// <returns>Verbleib im aktuellen Werkzeug.</returns>
        public override Result OnMouseLeave(object sender, EventArgs e, IViewMapGeo viewMap)
        {
            return Result.GoOn;
        }

        /// <summary>
        /// Behandelt das Maustasteenddruckereeignis.
        /// </summary>
        /// <param name="sender">Objekt, das das Ereignis ausgelöst hat.</param>
        /// <param name="e">MouseEventArgs dieses Ereignisses.</param>
        /// <param name="viewMap">Ansichtsdatenclass.</param>
        /// <param name="contextMenu">Kontextmenü.</param>
        /// <returns>Verbleib im aktuellen Werkzeug.</returns>
        public override Result OnMouseUp(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap, System.Windows.Forms.ContextMenu contextMenu)
        {
            // All views are invalidated before the base mouse-up handling runs.
            this.UpdateAllViews(ViewUpdateReason.InvalidateView);
            return base.OnMouseUp(sender, e, viewMap, contextMenu);
        }

        /// <summary>
        /// Hands this tool itself over as the resulting object and ends it with Done.
        /// </summary>
        protected Result LeaveObject()
        {
            this.ResultingObject = this;
            return Result.Done;
        }
    }


    /// <summary>
    /// A nestable rectangle tool. The first point with no reference plane selects the plane, the
    /// next point becomes P1 and later points become P2.
    /// </summary>
    public class CadToolRectOnPlane : global::DortaRo.Common.Tools.CadTool3dUniversal
    {
        /// <summary>
        /// Runs in nestable mode with an open polygon type. The plane restriction is off and the
        /// reference plane starts null, so the first click picks the plane.
        /// </summary>
        public CadToolRectOnPlane(Document doc, Brivelin.CyCore.BFoil foil, string undoText, Brivelin.CyCore.Cursors.Cursor cursor):
            base(doc, foil, undoText, cursor, Tool.ExclusiveMode.Nestable, ToolPolygon.PolyType.Open)
        {
            this.restrictToWorkingPlane = false;
            this.referencePlane = null;
        }
        
        protected override Brivelin.CyCore.Tools.Tool.Result TransferPoint(Brivelin.CyMath.Vector3 point)
        {
            // The base transfer runs first; this method returns GoOn on every path regardless of
            // the base result.
            base.TransferPoint(point);
            if (this.Referenceplane == null)
            {
                // The reference plane is set from the clicked point, and the cursor is reset to a
                // plain crosswire.
                bool planeInList = SetReferencePlane(point);
                
                this.UniversalCursor3D.CursorFlags = 0;
                this.UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire;
                
            }
            else
            {
                // At a count of one, the target point is stored as the first corner and the cursor
                // adds the rect flag. Any higher count overwrites P2 with each new target point.
                if (this.Count == 1)
                {

                    P1 = new Vector3(this.targetPoint);
                    this.UniversalCursor3D.CursorFlags = 0;
                    this.UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire | Cursor3dUniversalFlags.rect;
                }
                else if (this.Count > 1)
                {
                    P2 = new Vector3(this.targetPoint);
                    return Result.GoOn;
                }
            }
            return Result.GoOn;
        }

        /// <summary>
        /// After the base text is set, it is replaced with a prompt to pick a plane, but only while
        /// no reference plane has been chosen.
        /// </summary>
        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            if (this.referencePlane == null)
                Brivelin.CyCore.Application.StatusbarText = ResourceHelper.GetString("Common.Tools.CadToolRect.SelectPlaneForRect");
        }
    }

}
