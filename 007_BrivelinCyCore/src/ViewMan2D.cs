using System;
using System.Runtime.Serialization;
using System.Drawing;	//gdi
using System.Windows.Forms; //forms

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Serialization;


namespace Brivelin.CyCore
{
    /// <summary>
    /// A model view manager is the layer directly anchored to the model objects. Its task is
    /// to update and delete the representations of a model object when the model object is updated
    /// or removed from the model. It also takes care of the model objects' representations by
    /// providing services to build up or change a representation and provides a protocol for
    /// representing the model object on a communication medium. Thus the managed model object only
    /// hands down the requests to build up, update, or delete representations to its assigned model
    /// view managers and acts otherwise independently from representation related matters. Therefore
    /// a managed model object does not know where it is represented. It only knows that it may have
    /// representations and that these representations are identified by IDs. The ability to create such
    /// IDs is also offered by the model view managers. The event management acts like a connection
    /// table. When a model object is updated all the model view managers to which the model object
    /// is assigned to are informed. When the model is updated a ViewUpdateReason is attached to this message
    /// so the model view manager may anchor its updating activities to the update reason.
    /// 
    /// The important point is that a ModelViewManager is not anchored to the model objects themselves
    /// but to the document it mirrors.
    /// </summary>
    [Serializable()]
    public class ViewMan2D : ViewManGeo, IV2DMan
    {
        #region Data Members ...................................................................
        /// <summary>
        /// This object contains the model transformation. It has no implicite but an given coordinate
        /// system. 
        /// </summary>
        protected Matrix4/*!*/      matrixWC_ViewManC, matrixViewManC_WC;

        /// <summary>
        /// Current scale.
        /// </summary>
        protected double/*!*/      scale;
        #endregion .............................................................................
        #region 2D Data Members ...............................................................

        /// <summary>
        /// The representation flags determine how the object is represented, i.e. primitive or precise
        /// </summary>
        private Representation2D              reprFlags;

        /// <summary>
        /// Dictionary of BaseObject2DObjectList pairs. List may be empty, but not null.
        /// </summary>
        protected BaseObjectV2DObjectListDictionary/*!*/    baseObjV2dObjListDict =
                                                                new BaseObjectV2DObjectListDictionary(new BaseObjectDrawingPriorityComparer());

        /// <summary>
        /// Accumulate updates flag.
        /// </summary>
        protected bool                                          accumulateUpdates = true;

        /// <summary>
        /// List of V2DBoundingBox objects to accumulate updates.
        /// </summary>
        protected V2DBoundingBoxCollList/*!*/                   invalidationRects = new V2DBoundingBoxCollList();
        #endregion .............................................................................
        
        #region No Serialization ...............................................................
        public const double DefaultScale = 50.0;
        #endregion .............................................................................
        #region Enum Representation2D .............................................................
        /// <summary>
        /// Represntation flags, may be combined.
        /// </summary>
        [Flags]
        public enum Representation2D : uint
        {
            MeshObjectsExact = 0x00000001,
            MeshObjectsContour = 0x00000002,
            HiddenLineSection = 0x00000004,
        }
        #endregion .............................................................................

        /// <summary>
        /// This simple constructor makes an empty ModelViewMananger instance without a model.
        /// </summary>
        /// <param name="doc">Document it belongs to.</param>
        public ViewMan2D(Document doc, /*may*/Matrix4 viewTrans) : base(doc)
        {
            // Init matrices
            if (viewTrans == null)
                this.matrixViewManC_WC = new Matrix4(Matrix4.identityMatrix);
            else
                this.matrixViewManC_WC = new Matrix4(viewTrans);
            //^
            this.matrixWC_ViewManC = new Matrix4(this.matrixViewManC_WC.Inverse());

            // Set the scale and default  representation flags.
            this.scale = DefaultScale;
            // The flags start at zero, so this leaves contour mode as the only default flag.
            this.reprFlags |= ViewMan2D.Representation2D.MeshObjectsContour;
        }

        public ViewMan2D(ViewMan2D/*!*/ source) : base(source)
        {
            // Both matrices are copied, so the clone can be transformed without affecting the
            // source. The drawn objects themselves are not copied.
            this.matrixViewManC_WC = new Matrix4(source.matrixViewManC_WC);
            this.matrixWC_ViewManC = new Matrix4(source.matrixWC_ViewManC);
            this.scale = source.scale;
            this.reprFlags = source.reprFlags;
        }
        #region ISerializable Implementation ...................................................
        protected ViewMan2D(SerializationInfo/*!*/ info, StreamingContext context)
            : base(info, context)
        {
            // Init data members
            this.scale                  = (double) info.GetValue("scale", typeof(double));
            // This key must match the one written in GetObjectData. The inverse is not stored and
            // is rebuilt from it below.
            this.matrixViewManC_WC      = (/*!*/Matrix4) info.GetValue("matrixC_WC", typeof(Matrix4));
            this.reprFlags              = (Representation2D) info.GetValue("reprFlags", typeof(Representation2D));
            
            // Init other members
            this.matrixWC_ViewManC      = new Matrix4(this.matrixViewManC_WC.Inverse());
        }
        #endregion ..............................................................................

        // Properties
        /// <summary>
        /// Getting a readonly collection of all the base object - 2D object lists
        /// </summary>
        public BaseObjectV2DObjectListDictionary/*!*/ ObjectV2DDictionary
            { get { return this.baseObjV2dObjListDict; } }

        /// <summary>
        /// Getting/setting current scale
        /// </summary>
        public double Scale 			{ get { return this.scale; }        set { this.scale = value; } }

        /// <summary>
        /// Getting/setting representation flags.
        /// </summary>
        public Representation2D RepresentationFlags
        {
            get { return this.reprFlags; }
            set
            {
                // The representation is rebuilt only on an actual change, because the rebuild
                // removes and reinserts every mesh-based object.
                if (this.reprFlags != value)
                {
                    this.reprFlags = value;
                    this.AdjustToRepresentationFlags();
                }//if
            }//set
        }

        /// <summary>
        /// Get the ViewManC viewing plane
        /// </summary>
        public Plane            ViewPlane
        {
            get 
            {
                Vector3     origin_wc = this.matrixViewManC_WC.Origin;
                Vector3     zAxis     = this.matrixViewManC_WC.ZAxis;
                // Normalize returns the former length, which is discarded. Only the unit direction
                // is used as the plane normal.
                double      zoom      = zAxis.Normalize();        // no zoom for viewMan!

                return new Plane(zAxis, origin_wc);
            }
        }

        public Matrix4 Transform { get { return this.matrixViewManC_WC; } }

        // Operation
        #region 2D Geometry Manipulation .......................................................

        /// <summary>
        /// Transform a point from WC to ViewManC
        /// </summary>
        /// <param name="worldPoint"></param>
        /// <returns>transformed point</returns>
        public virtual Vector3 WCtoViewManC(Vector3/*!*/ worldPoint)
        {
            Vector3 viewManPoint = new Vector3(worldPoint);
            viewManPoint.Transform(matrixWC_ViewManC);
            return viewManPoint;
        }

        /// <summary>
        /// Transform a line from WC to ViewManC
        /// </summary>
        /// <param name="worldLine"></param>
        /// <returns>transformed line</returns>
        public virtual Line3 WCtoViewManC(Line3/*!*/ worldLine)
        {
            Line3 viewManLine = new Line3(WCtoViewManC(worldLine.p1), WCtoViewManC(worldLine.p2));
            return viewManLine;
        }

        /// <summary>
        /// Transform a polygon from WC to ViewManC
        /// </summary>
        /// <param name="worldPoly"></param>
        /// <returns>transformed poly3</returns>
        public virtual Poly3/*!*/ WCtoViewManC(Poly3/*!*/ worldPoly)
        {
            Poly3   viewManPoly = new Poly3();
            viewManPoly.Closed = worldPoly.Closed;
            // transform all points of the polygon
            foreach(Vector3/*!*/ worldPoint in worldPoly.Points)
                viewManPoly.Points.Add(WCtoViewManC(worldPoint));
            //^
            return viewManPoly;
        }

        /// <summary>
        /// Transform a point from ViewManC to WC
        /// </summary>
        /// <param name="viewManPoint"></param>
        /// <returns>transformed point</returns>
        public virtual Vector3 ViewManCtoWC(Vector3/*!*/ viewManPoint)
        {
            Vector3 worldPoint = new Vector3(viewManPoint);
            worldPoint.Transform(matrixViewManC_WC);
            return worldPoint;
        }

        /// <summary>
        /// Transform a line from ViewManC to WC
        /// </summary>
        /// <param name="viewManLine"></param>
        /// <returns>transformed line</returns>
        public virtual Line3/*!*/ ViewManCtoWC(Line3/*!*/ viewManLine)
        {
            Line3 worldLine = new Line3(viewManLine);
            worldLine.p1.Transform(matrixViewManC_WC);
            worldLine.p2.Transform(matrixViewManC_WC);
            return worldLine;
        }

        /// <summary>
        /// Transform a polygon from ViewManC to WC
        /// </summary>
        /// <param name="viewManPoly"></param>
        /// <returns>transformed polygon</returns>
        public virtual Poly3/*!*/ ViewManCtoWC(Poly3/*!*/ viewManPoly)
        {
            Poly3   worldPoly = new Poly3(viewManPoly);
            foreach(Vector3 point in worldPoly.Points)
                point.Transform(matrixViewManC_WC);
            return worldPoly;
        }
        #endregion ..............................................................................
        #region Object Manipulation ............................................................

        /// <summary>
        /// Insert base object 2D representation without updates.
        /// </summary>
        /// <remarks>
        /// If the object is within the visible the object will be represented,
        /// otherwise not.
        /// </remarks>
        public override void InsertRepresentation(BaseObject baseObject)
        {
            // Work only if object is inside the visibility.
            // Chekc if object is visible, not only the visibility.
            if (IsObjectVisible(baseObject))
                baseObject.Insert2DRep(this);
        }

        /// <summary>
        /// Remove an objects representation with updates.
        /// </summary>
        public override void RemoveBaseObject(BaseObject/*!*/ baseObject, bool updateOnly)
        {
            V2DObjectList   v2dObjectList = (V2DObjectList) this.baseObjV2dObjListDict[baseObject];

            // Only objects that are represented here are touched. The invalidation box is taken
            // before the list is cleared, since an emptied list no longer has a drawing extent.
            if (v2dObjectList != null)
            {
                // first take it off the list
                this.baseObjV2dObjListDict.Remove(baseObject);
                // Do updates ?
                if (accumulateUpdates)
                {
                    // Get the bounding box
                    V2DBoundingBox  bBox = v2dObjectList.GetDrawingRect(this, null);
                    
                    // Add bounding box to invalidation rects.
                    int     result = this.invalidationRects.Add(bBox);
                    
                    v2dObjectList.Clear();
                }//if
            }// if v2dObjectList
        }

        /// <summary>
        /// Disable graphics updates. Base calss disables its graphic updates flag only.
        /// Subclasses should overwrite and update their objects states as well.
        /// </summary>
        public override bool Disable(bool accumulateUpdates)
        {
            // This returns true only when the state actually changed. A second Disable neither
            // changes the accumulate flag nor reports success, so nested callers can tell whether
            // they must re-enable.
            if (this.viewManagerEnabled)
            {
                this.viewManagerEnabled = false;
                this.accumulateUpdates = accumulateUpdates;
                return true;
            }//if
            return false;
        }
        
        /// <summary>
        /// Enable graphics updates. Base class enables its graphic updates flag only.
        /// Subclasses should overwrite and update their objects states as well.
        /// </summary>
        public override void Enable(bool immediateUpdate)
        {
            // Enable only acts on a disabled manager. If rectangles were collected, only those
            // areas are repainted. Otherwise a full update is done only on request.
            if (!this.viewManagerEnabled)
            {
                // Set view manager state to enabled
                this.viewManagerEnabled = true;

                // Updates needed ?
                if (invalidationRects.Count > 0)
                {
                    // Determine views beloging to this view manager.
                    foreach (object item in this)
                    {
                        // A view manager may hold view maps of other kinds; only 2D view maps are
                        // invalidated here.
                        ViewMap2D viewMap = item as ViewMap2D;
                        if (viewMap == null)
                            continue;
                        // Invalidate each rectangle separately
                        foreach (V2DBoundingBox bBox in invalidationRects)
                        {
                            // An empty box stands for "repaint everything". The whole view is
                            // invalidated and the remaining rectangles for that view are skipped
                            // by the break. If the view has no b_, the empty box falls through to
                            // InvalidateRect.
                            if (bBox.IsEmpty)
                            {
                                // Invalidate whole view
                                if (viewMap.ViewControlX != null)
                                { viewMap.ViewControlX.Invalidate(); break; }
                            }//if
                            // Invalidate region of interest
                            viewMap.InvalidateRect(bBox, true, false);
                        }//foreach
                    }//foreach

                    // Release all invalidatetion rects.
                    invalidationRects.Clear();
                }
                else if (immediateUpdate)
                    //Cannot simply invalidate each view, hence object is not visible across all views.
                    UpdateAllViews(ViewUpdateReason.InvalidateView, null);
                //^
            }//if
        }

        /// <summary>
        /// Create a ViewMap2D on the client area of the associated Graphic.
        /// </summary>
        /// <param name="view"></param>
        /// <returns>the ViewMap2D just created.</returns>
        public override IViewMap CreateViewMap(IView view)
        {
            if (view == null)
                throw new BaseArgumentNullException("view");
            //^
            return new ViewMap2D(view, this);
        }

        public virtual bool SelectByPoint(ViewMap2D/*!*/ viewMap, Vector2/*!*/ point,
                                          /*out*/SelectionList/*!*/ selectedObjects,
                                          double selectionRadius)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            if (point == null)
                throw new BaseArgumentNullException("point");
            if (selectedObjects == null)
                throw new BaseArgumentNullException("selectedObjects");
            //^

            ObjectDetectionArgs args = new ObjectDetectionArgs(Application.Settings.Selection.SelectableObjectsList);
            args.ActiveFoil = viewMap.ActiveFoil;
            args.UpdateHitRadius(viewMap);

            // First select the topmost one
            BaseObjectCollList  baseObjectList = this.ObjectsUnderCursor(point, args);
            // Adding to the caller's list does not clear it first. The result only says whether
            // this call found anything.
            if (baseObjectList == null)
                return false;
            // add all the base objects
            foreach (BaseObject/*!*/baseObject in baseObjectList)
            {
                Selection   sel = new Selection(baseObject, 0.0);
                int         nSel = selectedObjects.Add(sel);
            }//foreach

            return baseObjectList.Count > 0;
        }

        public virtual bool SelectByRect(ViewMap2D/*!*/viewMap, BBox2/*!*/selectionRect, 
                                          /*out*/SelectionList/*!*/selectedObjects)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            if (selectionRect == null)
                throw new BaseArgumentNullException("selectionRect");
            if (selectedObjects == null)
                throw new BaseArgumentNullException("selectedObjects");
            //^
            bool    selOccurred = false;
            AppSettings settings = Application.Settings;

            ObjectDetectionArgs     args = new ObjectDetectionArgs(Application.Settings.Selection.SelectableObjectsList);
            args.ActiveFoil = viewMap.ActiveFoil;
            args.UpdateHitRadius(viewMap);
            
            // go thru whole list and collect objects
            foreach (BaseObjectV2DObjectListPair/*!*/pair in this.ObjectV2DDictionary)
            {
                BaseObject baseObject = pair.Key;
                if (args.Matches(baseObject))
                {
                    Poly2   poly = baseObject.GetPoly2D(this);
                    
                    if (poly != null)
                    {
                        // Open outlines are widened by the hit radius, exactly as for point
                        // selection.
                        if (!poly.Closed)
                            poly = poly.CreateBoundingPolygon(args.HitRadius);

                        // The frame mode decides the rule. Hit-by-frame uses only the outline's
                        // bounding box, so an object can be selected even though its actual shape
                        // misses the frame.
                        if (settings.Selection.FrameSelection == SelectionSettings.FrameSelectionType.HitByFrame)
                        {
                            // check for intersection
                            if (poly.GetBBox().Intersect(selectionRect))
                            {
                                Selection sel = new Selection(baseObject, 0);
                                selectedObjects.Add(sel);
                                selOccurred = true;
                            }
                        }
                        if (settings.Selection.FrameSelection == SelectionSettings.FrameSelectionType.CompleteInFrame)
                        {
                            if (poly.IsInside(selectionRect))
                            {
                                Selection sel = new Selection(baseObject, 0);
                                selectedObjects.Add(sel);
                                selOccurred = true;
                            }
                        }
                    }//if
                }//if
            }//foreach
            return selOccurred;
        }

        public override void SelectObject(BaseObject baseObject/*!*/)
        {
            this.UpdateObjectState(baseObject);
        }

        public override void DeselectObject(BaseObject baseObject/*!*/)
        {
            this.UpdateObjectState(baseObject);
        }

        public virtual void UpdateObjectState(BaseObject baseObject)
        {
            V2DObjectList v2dObjectList = (V2DObjectList)this.baseObjV2dObjListDict[baseObject];

            if (v2dObjectList == null)
                return;

            // Do updates ?
            if (this.accumulateUpdates)
            {
                // Get the bounding box
                V2DBoundingBox  bBox = v2dObjectList.GetDrawingRect(this, null);

                // Add bounding box to invalidation rects.
                int     result = this.invalidationRects.Add(bBox);
            }
        }
        #endregion ..............................................................................
        #region Object Search ..................................................................

        /// <summary>
        /// Searches all objects located under the cursor describing the given cursor position.
        /// The objects are listed in a sorted order starting with the object closest to eye
        /// (topmost) and ending with the object farmost from eye (bottommost).
        /// </summary>
        /// <param name="point"> the point on the screen where to search for nearest objects
        /// given in client coordinates.</param>
        /// <returns> a list of objects found; null if no objects where found.</returns>
        public virtual BaseObjectCollList ObjectsUnderCursor(ViewMap2D/*!*/ viewMap, Point point,
                                                             ObjectDetectionArgs args)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            //^

            if (args == null)
                args = new ObjectDetectionArgs();

            // Update the hit radius
            args.UpdateHitRadius(viewMap);

            // transform dc to ViewManC coords
            Vector2/*!*/    viewManPoint = viewMap.DCtoViewManC(point);

            return this.ObjectsUnderCursor(viewManPoint, args);
        }

        /// <summary>
        /// Searches all objects located under the cursor describing the given cursor position.
        /// The objects are listed in a sorted order starting with the object closest to eye
        /// (topmost) and ending with the object farmost from eye (bottommost).
        /// </summary>
        /// <param name="point"> the world point where to search for nearest objects.</param>
        /// <returns> a list of objects found; null if no objects where found.</returns>
        public virtual BaseObjectCollList ObjectsUnderCursor(ViewMap2D/*!*/ viewMap, Vector3/*!*/ point,
                                                              ObjectDetectionArgs args)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            //^

            if (args == null)
                args = new ObjectDetectionArgs();

            // Update the hit radius
            args.UpdateHitRadius(viewMap);

            // transform wc to ViewManC coords
            Vector2/*!*/ point2 = viewMap.WCtoViewManC(point);

            return this.ObjectsUnderCursor(point2, args);
        }

        public virtual IBaseObject ObjectUnderCursor(ViewMap2D viewMap, Point point,
                                                     ObjectDetectionArgs args)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            //^

            if (args == null)
                args = new ObjectDetectionArgs();

            // Update the hit radius
            args.UpdateHitRadius(viewMap);

            // transform dc to ViewManC coords
            Vector2/*!*/ viewManPoint = viewMap.DCtoViewManC(point);

            return this.ObjectUnderCursor(viewManPoint, args);
        }

        public virtual IBaseObject ObjectUnderCursor(ViewMap2D/*!*/ viewMap, Vector3/*!*/ point,
                                                     ObjectDetectionArgs args)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            //^

            if (args == null)
                args = new ObjectDetectionArgs();

            // Update the hit radius
            args.UpdateHitRadius(viewMap);

            // transform wc to ViewManC coords
            Vector2/*!*/ point2 = viewMap.WCtoViewManC(point);

            return this.ObjectUnderCursor(point2, args);
        }

        /// <summary>
        /// Get the list of base objects whose geometry intersect the given line
        /// </summary>
        /// <param name="viewMap"></param>
        /// <param name="line"></param>
        /// <param name="filterType"></param>
        /// <returns></returns>
        public virtual BaseObjectCollList ObjectsIntersectedByLine(ViewMap2D/*!*/viewMap, Line3/*!*/line, Type filterType)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            if (line == null)
                throw new BaseArgumentNullException("line");
            //^

            Vector2/*!*/p1 = viewMap.WCtoViewManC(line.p1);
            Vector2/*!*/p2 = viewMap.WCtoViewManC(line.p2);
            Line2/*!*/l = new Line2(p1, p2);

            return this.ObjectsIntersectedByLine(l, filterType);
        }

        /// <summary>
        /// Get the index of the anchor point within the anchor point list of the base object 
        /// which is closest to the given world point.
        /// Hit radius is taken directly.
        /// </summary>
        /// <param name="viewMap"></param>
        /// <param name="baseObject"></param>
        /// <param name="point"></param>
        /// <returns></returns>
        public virtual int GetAnchorPointIndex(ViewMap2D viewMap, BaseObject/*!*/baseObject, Vector3/*!*/point)
        {
            if (viewMap == null)
                throw new BaseArgumentNullException("viewMap");
            if (baseObject == null)
                throw new BaseArgumentNullException("baseObject");
            if (point == null)
                throw new BaseArgumentNullException("point");
            //^

            if (! (baseObject is IAnchorPointsProvider))
                return -1;

            // get the anchor points
            IAnchorPointsProvider   provider = baseObject as IAnchorPointsProvider;
            // A provider without anchor points is treated like a non-provider and gives -1.
            if (provider.AnchorPoints == null)
                return -1;

            // finally do the hit test
            Vector2   viewManPoint = new Vector2(WCtoViewManC(point));
            // The test compares in the view plane with NearEqual, so anchor points that differ
            // only along the view direction are seen as the same.
            for (int i = 0; i < provider.AnchorPoints.Count; i++)
            {
                if (new Vector2(WCtoViewManC(provider.AnchorPoints[i])).NearEqual(viewManPoint))
                    return i;
            }//for
            return -1;
        }

        /// <summary>
        /// Get the intersection points of the given 3D line with the IMeasureIntersectionLinesProvider's
        /// border lines.  The result is stored in iPoints, which will be cleared first.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="ml"></param>
        /// <param name="iPoints"></param>
        /// <returns>true if there is valid result, false if no intersection</returns>
        public virtual bool GetMeasureIntersectionPoints(BaseObject baseObject,
                                                         Line3/*!*/ml, Vector3List/*!*/iPoints)
        {
            if (baseObject == null)
                throw new BaseArgumentNullException("baseObject");
            if (ml == null)
                throw new BaseArgumentNullException("ml");
            if (iPoints == null)
                throw new BaseArgumentNullException("iPoints");
            //^

            // is the object of the right type ?
            if (! (baseObject is IMeasureIntersectionLinesProvider))
                return false;

            // The list is cleared only after the type check. For an object that is not a measure
            // intersection lines provider, the caller's list is returned untouched together with
            // false.
            iPoints.Clear();

            // find out all intersection points
            Vector3List theList = this.GetMeasureIntersectionPoints(baseObject, ml);
            if (theList != null)
            {
                // exclude doublets
                foreach (Vector3/*!*/theISector in theList)
                {
                    bool    match = true;
                    foreach (Vector3/*!*/iPoint in iPoints)
                    {
                        if (theISector.NearEqual(iPoint))
                        {
                            match = false;
                            break;
                        }//if
                    }//foreach
                    if (match)
                        iPoints.Add(theISector);
                }//foreach
            }
            return iPoints.Count > 0;
        }

        /// <summary>
        /// Get the collection of cursor lines for the base object
        /// </summary>
        /// <param name="baseObject"></param>
        /// <returns></returns>
        public virtual Line2List GetCursorLines(BaseObject baseObject)
        {
            return this.Get2DLines(baseObject);
        }

        /// <summary>
        /// Store the selected objects in user symbol dir and make user symbol available
        /// </summary>
        public virtual void SaveSelectedObjectsAsSymbol()
        {
            this.SaveSelectedObjectsAsSymbol(null, null);
        }

        /// <summary>
        /// Store the selected objects in user symbol dir on default base line and make user symbol available
        /// </summary>
        public virtual void SaveSelectedObjectsAsSymbol(string path, V2DObjectList v2dAdded)
        {
            // First compile the list of 2D objects
            V2DObjectList   v2dObjects = new V2DObjectList();
            // Only selected objects that allow saving to a symbol file and have a non-empty
            // representation in this view manager contribute. If none qualify, nothing is written
            // and no dialog is shown.
            foreach (BaseObject/*!*/baseObject in this.ViewManDoc.SelectedObjects)
            {
                // Only use allowed symbol types
                if (baseObject.SaveToSymbolFile == false)
                    continue;

                V2DObjectList      objList = (V2DObjectList)this.baseObjV2dObjListDict[baseObject];

                // Lists containing infinite objects are skipped because they have no finite extent
                // to center or preview. Copies are taken so that the translation below never moves
                // the shapes still shown in the view.
                if (objList != null && objList.Count > 0 && !objList.IsInfinite)
                    v2dObjects.AddRange(objList.Copy());
            }//if

            if (v2dObjects.Count > 0)
            {
                Image               img = null;
                try
                {
                    // first generate an image
                    ViewMap2D   viewMap = this[0] as ViewMap2D;
                    if (viewMap != null)
                    {
                        try
                        {
                            Image       theImage;
                            // The selection is first drawn at full client size with the view's own
                            // mapping. The part covering the drawing rectangle is then cut out
                            // below.
                            theImage = new Bitmap(viewMap.ViewForm.ClientRectangle.Width, viewMap.ViewForm.ClientRectangle.Height);
                            
                            try
                            {
                                // Draw objects to image
                                using(Graphics g = Graphics.FromImage(theImage))
                                {
                                    g.Clear(Color.White);
                                    foreach (V2DObject v2dObject in v2dObjects)
                                        v2dObject.Draw(viewMap, g, V2DObjectDrawingFlags.None);
                                    g.Flush();
                                }//using
                                
                                // get size and position of image (device context)
                                V2DBoundingBox  imgRect = v2dObjects.GetDrawingRect(this, viewMap);
                                Point           imgMin = viewMap.ViewManCtoDC(imgRect.min);
                                Point           imgMax = viewMap.ViewManCtoDC(imgRect.max);
                                // Min and max are taken again because the y axis of the device
                                // context can run opposite to view manager coordinates, so
                                // imgRect.min need not map to the top left.
                                Point           topLeft = new Point(Util.Min(imgMin.X, imgMax.X), Util.Min(imgMin.Y, imgMax.Y));
                                Point           bottomRight = new Point(Util.Max(imgMin.X, imgMax.X), Util.Max(imgMin.Y, imgMax.Y));
                                int             width = bottomRight.X - topLeft.X;
                                int             height = bottomRight.Y - topLeft.Y;
                                
                                // square the image
                                if (width > height)
                                {
                                    int inc = width - height;
                                    topLeft.Y -= (int)(inc / 2);
                                    bottomRight.Y += (int)(inc / 2);
                                }
                                else if (height > width)
                                {
                                    int inc = height - width;
                                    topLeft.X -= (int)(inc / 2);
                                    bottomRight.X += (int)(inc / 2);
                                }
                                
                                Rectangle       rect = new Rectangle(topLeft.X, topLeft.Y,
                                                                    bottomRight.X - topLeft.X, bottomRight.Y - topLeft.Y);
                                // A 6 pixel margin on every side keeps strokes at the border
                                // inside the crop. A 100 by 100 box becomes 112 by 112, which is
                                // then scaled down to the 48 by 48 thumbnail.
                                rect.Inflate(6, 6);
                                
                                using(Image img2 = new Bitmap(rect.Width, rect.Height))
                                {
                                    using(Graphics g = Graphics.FromImage(img2))
                                    {
                                        g.Clear(Color.White);
                                        Rectangle destRect = new Rectangle(0, 0, rect.Width, rect.Height);
                                        // The source rectangle can reach past the bitmap edges
                                        // after squaring and inflating. Any area outside the drawn
                                        // bitmap stays white because the target was cleared first.
                                        Rectangle srcRect = new Rectangle(rect.X, rect.Y, rect.Width, rect.Height);
                                        g.DrawImage(theImage, destRect, srcRect, GraphicsUnit.Pixel);
                                        g.Flush();
                                    }//using
                                    img = img2.GetThumbnailImage(48, 48, new Image.GetThumbnailImageAbort(ViewMan2D.ThumbnailAbort), IntPtr.Zero);
                                }
                            }
                            finally
                            {
                                if (theImage != null)
                                    theImage.Dispose();
                            }
                        }
                        catch
                        {
                            // Any failure while building the preview is swallowed. The symbol is
                            // still saved, just without an image.
                            img = null;
                        }
                    }

                    // The extra objects are added after the preview is drawn, so they never appear
                    // in the thumbnail. They do take part in the centering and are saved with the
                    // symbol.
                    if (v2dAdded != null)
                        v2dObjects.AddRange(v2dAdded);

                    // shift them to origin
                    Vector2     center = v2dObjects.GetBoundingBox().GetCenter();
                    // The symbol is moved so the centre of its bounding box lies at the view
                    // manager origin. A box from (10,20) to (30,40) has centre (20,30) and is
                    // moved by (-20,-30).
                    Vector2     move = new Vector2(0.0, 0.0) - center;
                    Matrix4     trafo = new Matrix4();
                    trafo.InitTranslated(move.x, move.y, 0.0);
                    v2dObjects.Transform(trafo);

                    // now save
                    if (path == null)
                    {
                        CySaveFileDialog    saveFile = new CySaveFileDialog(CyFileType.Symbol, new SymbolWriter());
                        if (saveFile.ShowDialog() == DialogResult.OK)
                        {
                            SymbolWriter writer = saveFile.ChosenWriter as SymbolWriter;
                            if (writer != null)
                            {
                                PersistentSymbol    persSymb = new PersistentSymbol(v2dObjects);
                                bool                ok = writer.Write(persSymb, saveFile.ChosenFile, img);
                            }
                        }
                    }
                    else
                    {
                        SymbolWriter        writer = new SymbolWriter();
                        PersistentSymbol    persSymb = new PersistentSymbol(v2dObjects);
                        bool                ok = writer.Write(persSymb, path, img);
                    }
                }
                catch (SystemException e)
                {
                    Logging.Log(this, "Save Symbol failed:\n", e.Message, LoggingType.Error);
                }
                finally
                {
                    if (img != null)
                        img.Dispose();
                }
            }// if
        }
        #endregion ..............................................................................
        #region Internal Methods ...............................................................

        protected virtual void AdjustToRepresentationFlags()
        {
            // Updates are disabled without accumulating, so the rebuild below collects no
            // invalidation rectangles. Enable(true) then finds none and repaints all views at
            // once.
            bool    viewManEnabled = false;
            if (this.viewManagerEnabled)
            {
                // Disable with not accumulating updates
                bool    success = this.Disable(false);
                viewManEnabled = true;
            }//if
            
            BaseObjectCollList  rebuildList = new BaseObjectCollList();
            foreach (BaseObjectV2DObjectListPair pair in this.baseObjV2dObjListDict)
            {
                BaseObject      baseObject = pair.Key;
                V2DObjectList   v2dObjectList = pair.Value;
                foreach (V2DObject v2dObject in v2dObjectList)
                {
                    // Only the first drawn object of each list is inspected. A base object is
                    // rebuilt only when that first object is a mesh object, because those are the
                    // ones whose look depends on the representation flags.
                    if (!(v2dObject is V2DMeshObject))
                        break;
                    rebuildList.Add(baseObject);
                    break;
                }//foreach
            }//foreach

            foreach (BaseObject baseObject in rebuildList)
            {
                // The old representation is dropped and then rebuilt under the new flags.
                // InsertRepresentation only reinserts it if the object is still visible.
                this.RemoveBaseObject(baseObject, false);
                this.InsertRepresentation(baseObject);
            }//foreach

            if (viewManEnabled)
                // Update all views.
                this.Enable(true);
        }

        /// <summary>
        /// Thumbnail creation is never aborted.
        /// </summary>
        private static bool ThumbnailAbort()
        {
            return false;
        }
        #endregion ..............................................................................
        #region 2D Graphics Manipulation .......................................................

        //
        // I don't think it is worthwhile to separate these method into an additional subregion
        //

        #region Insert Various 2D Primitives ...................................................
        // [ ] point
        /// <summary>
        /// Insert a point tied to the given base object into the 2D view.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point"></param>
        /// <param name="markerProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertPoint(BaseObject baseObject, Vector3/*!*/point,
                                        MarkerProperties/*!*/markerProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            Vector2             point2d = new Vector2(this.WCtoViewManC(point)); 
            V2DPoint            v2dPoint = new V2DPoint(point2d, markerProps, objectBehaviorFlags, priority);

            // Insert it
            this.InsertV2DObject(baseObject, v2dPoint);
        }

        /// <summary>
        /// Insert a point tied to the given base object into the 2D view.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point"></param>
        /// <param name="markerProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertPoint(BaseObject baseObject, Vector3/*!*/point,
                                        MarkerProperties/*!*/markerProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoint(baseObject, point, markerProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }
        
        // [ ] line
        /// <summary>
        /// Insert a line segment into the 2D view that is associated to
        /// the given base object.
        /// Line segments of zero length are not inserted.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <param name="lineProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertLineSegment(BaseObject baseObject,
                                              Vector3/*!*/ point1, Vector3/*!*/ point2,
                                              LineProperties/*!*/lineProps,
                                              V2DObjectBehaviorFlags objectBehaviorFlags,
                                              int priority)
        {
            Line2				line2d = new Line2(new Vector2(this.WCtoViewManC(point1)),
                                                   new Vector2(this.WCtoViewManC(point2)));
            // Is the line of finite length ?
            if (Util.NearZero(line2d.Length))
            {
                // The zero length warning is only logged for top views. Other views may
                // legitimately see a line end-on and collapse it to a point.
                if (this is ViewManTopView)
                    Logging.Log(this, "Geometrical error", "Line segment of zero length", LoggingType.Warning);
                return;
            }//if
            // Forward
            this.InsertLineSegment(baseObject, lineProps, objectBehaviorFlags, priority, line2d);
        }

        /// <summary>
        /// Insert a line segment into the 2D view that is associated to the
        /// given base object.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <param name="lineProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertLineSegment(BaseObject baseObject,
                                              Vector3/*!*/ point1, Vector3/*!*/ point2,
                                              LineProperties/*!*/lineProps,
                                              V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertLineSegment(baseObject, point1, point2, lineProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }
        
        /// <summary>
        /// Insert a line segment into the 2D view that is associated to the given base object.
        /// Line segments of zero length are not inserted.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <param name="lineProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertLineSegment(BaseObject baseObject, 
                                              Vector2/*!*/ point1,  Vector2/*!*/ point2,
                                              LineProperties/*!*/lineProps,
                                              V2DObjectBehaviorFlags objectBehaviorFlags,
                                              int priority)
        {
            // Is the line of finite length ?
            if (point1.NearEqual(point2))
            {
                Logging.Log(this, "Geometrical error", "Line segment of zero length", LoggingType.Warning);
                return;
            }//if

            // Forward
            Line2               line2d = new Line2(point1, point2);
            this.InsertLineSegment(baseObject, lineProps, objectBehaviorFlags, priority, line2d);
        }

        private void InsertLineSegment(BaseObject/*!*/baseObject, LineProperties/*!*/lineProps,
                                       V2DObjectBehaviorFlags objectBehaviorFlags,
                                       int priority, Line2/*!*/line2d)
        {
            // Line based on GDIPlus Pen ?
            if (lineProps.LineStyle == LineStyle.CustomTemplateExcursion)
            {
                // The style from the shared list is cloned, so settings made on one line's style
                // cannot leak into other lines using the same pen style.
                GDIDeviationLineStyle gdiDeviationStyle =
                                        DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(lineProps.PenStyle)
                                                                                       .Clone() as GDIDeviationLineStyle;
                this.InsertLineSegment(baseObject, lineProps, gdiDeviationStyle,
                                       objectBehaviorFlags, priority, line2d);
            }
            else // Use a normal line
            {
                V2DLine     v2dLine = new V2DLine(line2d, lineProps, objectBehaviorFlags, priority);
                this.InsertV2DObject(baseObject, v2dLine);
            }
        }

        /// <summary>
        /// This is the real version creating a V2DDeviationlLine segment (but not the "GDIPlus" version *)
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="lineProps"></param>
        /// <param name="deviationStyle"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        /// <param name="line2d"></param>
        private void InsertLineSegment(BaseObject/*!*/baseObject, LineProperties/*!*/lineProps,
                                      GDIDeviationLineStyle/*!*/deviationStyle,
                                      V2DObjectBehaviorFlags objectBehaviorFlags,
                                      int priority, Line2/*!*/line2d)
        {
            // Construction failures are logged with the stack trace and the segment is dropped.
            // The caller is never told.
            try
            {
                V2DDeviationLine v2dLine = new V2DDeviationLine(line2d, lineProps,
                                                                deviationStyle,
                                                                objectBehaviorFlags, priority);
                this.InsertV2DObject(baseObject, v2dLine);
            }
            catch (Exception x)
            {
                Logging.Log(this, x.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// This is the real version creating a V2DInsulationlLine segment (but not the "GDIPlus" version *)
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="lineProps"></param>
        /// <param name="deviationStyle"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        /// <param name="line2dStart"></param>
        /// <param name="line2dEnd"></param>
        private void InsertLineSegment(BaseObject/*!*/baseObject, LineProperties/*!*/lineProps,
                                      GDIDeviationLineStyle/*!*/deviationStyle,
                                      V2DObjectBehaviorFlags objectBehaviorFlags,
                                      int priority, Line2/*!*/line2dStart, Line2/*!*/line2dEnd)
        {
            try
            {
                V2DInsulationLine v2dLine = new V2DInsulationLine(line2dStart, line2dEnd,
                                                                  lineProps, deviationStyle,
                                                                  objectBehaviorFlags, priority);
                this.InsertV2DObject(baseObject, v2dLine);
            }
            catch (Exception x)
            {
                Logging.Log(this, x.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Insert a line segment into the 2D view that is associated to the
        /// given base object.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <param name="lineProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertLineSegment(BaseObject baseObject, 
                                              Vector2/*!*/ point1,  Vector2/*!*/ point2,
                                              LineProperties/*!*/lineProps,
                                              V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertLineSegment(baseObject, point1, point2, lineProps,
                                   objectBehaviorFlags, baseObject.DrawingPriority);
        }
        // [ ] DeviationLineSegment
        /// <summary>
        /// Insert a line segment into the 2D view that is associated to the given base object.
        /// Line segments of zero length are not inserted.
        /// <b>Note:</b> To provide positive zOrder ( = upper Z diection = in-screen) use LineProperties.Positive = true, 
        /// to provide negative zOrder (= lower Z diection) use LineProperties.Positive = false
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <param name="lineProps"></param>
        /// <param name="deviationStyle"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertDeviationLineSegment(BaseObject baseObject,
                                                       Vector3/*!*/ point1, Vector3/*!*/ point2,
                                                       LineProperties/*!*/lineProps,
                                                       GDIDeviationLineStyle/*!*/deviationStyle,
                                                       V2DObjectBehaviorFlags objectBehaviorFlags,
															 int priority)
        {
            Line2               line2d = new Line2(new Vector2(this.WCtoViewManC(point1)),
                                                   new Vector2(this.WCtoViewManC(point2)));

            // Is the line of finite length ?
            if (Util.NearZero(line2d.Length))
            { 
                if (this is ViewManTopView)
                    Logging.Log(this, "Geometrical error", "Line segment of zero length", LoggingType.Warning);
                return;
            }//if

            // Forward
            this.InsertLineSegment(baseObject, lineProps, deviationStyle, objectBehaviorFlags, priority, line2d );
        }

        /// <summary>
        /// Insert a deviation line segment into the 2D view that is associated to the given base object.
        /// Line segments of zero length are not inserted.
        /// <b>Note:</b> To provide positive zOrder ( = upper Z diection = in-screen) use LineProperties.Positive = true, 
        /// to provide negative zOrder (= lower Z diection) use LineProperties.Positive = false
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="line1"></param>
        /// <param name="line2"></param>
        /// <param name="lineProps"></param>
        /// <param name="deviationStyle"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertInsulationSegment(BaseObject baseObject,
                                                    Line3/*!*/ line1, Line3/*!*/ line2,
                                                    LineProperties/*!*/lineProps,
                                                    GDIDeviationLineStyle/*!*/deviationStyle,
                                                    V2DObjectBehaviorFlags objectBehaviorFlags,
                                                    int priority)
        {
            // Only the first line is checked for zero length; the second is not checked.
            // Both lines are transformed to view manager coordinates before being converted to 2D.
            Line2               line2dStart = new Line2(new Vector2(this.WCtoViewManC(line1.p1)),
                                                        new Vector2(this.WCtoViewManC(line1.p2)));

            // Is the line of finite length ?
            if (Util.NearZero(line2dStart.Length))
            { 
                if (this is ViewManTopView)
                    Logging.Log(this, "Geometrical error", "Line segment of zero length", LoggingType.Warning);
                return;
            }//if

            // Forward
            this.InsertLineSegment(baseObject, lineProps, deviationStyle, objectBehaviorFlags, priority,
                                   line2dStart, new Line2(this.WCtoViewManC(line2)));
        }

        // [ ] infinite line
        /// <summary>
        /// Insert a infinite line into the 2D view that is associated to
        /// the given base object.
        /// Line segments of zero length are not inserted.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <param name="lineProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertInfiniteLine(BaseObject baseObject,
                                               Vector3/*!*/ point1, Vector3/*!*/ point2,
                                               LineProperties/*!*/lineProps,
                                               V2DObjectBehaviorFlags objectBehaviorFlags,
                                               int priority)
        {
            Line2               line2d = new Line2(new Vector2(this.WCtoViewManC(point1)),
                                                   new Vector2(this.WCtoViewManC(point2)));

            // Infinte line ?
            if (line2d.Length < 1e-05)
                return;
            //^
            // Set proper flags
            if ((objectBehaviorFlags &
                V2DObjectBehaviorFlags.Infinite) != V2DObjectBehaviorFlags.Infinite)
                objectBehaviorFlags |= V2DObjectBehaviorFlags.Infinite;
            //^
            V2DLine             v2dLine = new V2DLine(line2d, lineProps, objectBehaviorFlags, priority);
            this.InsertV2DObject(baseObject, v2dLine);
        }

        /// <summary>
        /// Insert a infinite line into the 2D view that is associated to the given base object.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <param name="lineProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertInfiniteLine(BaseObject baseObject, 
                                               Vector3/*!*/ point1, Vector3/*!*/point2,
                                               LineProperties/*!*/lineProps,
                                               V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertInfiniteLine(baseObject, point1, point2, lineProps,
                                    objectBehaviorFlags, baseObject.DrawingPriority);
        }

        // [ ] arc
        /// <summary>
        /// Insert an circular arc into the 2D view which is associated
        /// to the given base object.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="arc"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertArc3(BaseObject baseObject, Arc3/*!*/ arc, 
                                       LineProperties/*!*/lineProps, FillProperties/*!*/fillProps,
                                       V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
           Poly2Ex         poly2d = new Poly2Ex();
           // The arc is turned into a polyline before projection, so it is stored as a polygon
           // contour rather than as a true arc.
           Poly2           contour = new Poly2( this.WCtoViewManC ( arc.Discretize(false) ) );

            int             contourIndex = poly2d.Contours.Add(contour);

            V2DArc          v2dArc = new V2DArc(poly2d, fillProps, lineProps,
                                                objectBehaviorFlags, priority);
            this.InsertV2DObject(baseObject, v2dArc);
        }

        /// <summary>
        /// Insert a circular arc into the 2D view which is associated
        /// to the given base object.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="arc"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertArc3(BaseObject baseObject, Arc3/*!*/ arc, 
                                       LineProperties/*!*/lineProps, FillProperties/*!*/fillProps,
                                       V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertArc3(baseObject, arc, lineProps, fillProps, objectBehaviorFlags, baseObject.DrawingPriority);
        }

        // [ ] rect
        /// <summary>
        /// Insert a rectangle into the 2D view which is associated to the
        /// given base object.
        /// pts[0] is the lower left corner of the orginal box and all
        /// other points are counted in counter-clockwise sense.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="pt1"></param>
        /// <param name="pt2"></param>
        /// <param name="pt3"></param>
        /// <param name="pt4"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertRect(BaseObject baseObject, 
                                       Vector3/*!*/ pt1, Vector3/*!*/ pt2, Vector3/*!*/ pt3, Vector3/*!*/ pt4,
                                       LineProperties/*!*/lineProps, FillProperties/*!*/fillProps,
                                       V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            // Transform points
            Vector2List         v2dList = new Vector2List();
            v2dList.Add(new Vector2(this.WCtoViewManC(pt1)));
            v2dList.Add(new Vector2(this.WCtoViewManC(pt2)));
            v2dList.Add(new Vector2(this.WCtoViewManC(pt3)));
            v2dList.Add(new Vector2(this.WCtoViewManC(pt4)));

            // store all edges in a Poly2Ex
            Poly2Ex         poly = new Poly2Ex(new Poly2(v2dList, true));
            // The rectangle is always drawn closed, whatever the order of the four corners.
            poly.Contours[0].Closed = true;

            V2DObject       v2dRect = new V2DPolygon(poly, fillProps, lineProps, objectBehaviorFlags, priority);
            this.InsertV2DObject(baseObject, v2dRect);
        }

        /// <summary>
        /// Insert a rectangle into the 2D view which is associated to the
        /// given base object.
        /// pts[0] is the lower left corner of the orginal box and all
        /// other points are counted in counter-clockwise sense.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="pt1"></param>
        /// <param name="pt2"></param>
        /// <param name="pt3"></param>
        /// <param name="pt4"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertRect(BaseObject baseObject, 
                                       Vector3/*!*/ pt1, Vector3/*!*/ pt2, Vector3/*!*/ pt3, Vector3/*!*/ pt4,
                                       LineProperties/*!*/lineProps, FillProperties/*!*/fillProps,
                                       V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertRect(baseObject, pt1, pt2, pt3, pt4, lineProps, fillProps, 
                            objectBehaviorFlags, baseObject.DrawingPriority);
        }

        // [ ] image

        /// <summary>
        /// Insert an image into the 2D view which is associated to the given base object.
        /// </summary>
        public virtual void InsertImage(BaseObject baseObject,
                                        Vector3/*!*/ pt1, Vector3/*!*/ pt2, Vector3/*!*/ pt3, Vector3/*!*/ pt4,
                                        LineProperties/*!*/lineProps, FillProperties/*!*/fillProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            // Transform points
            Vector2List         v2dList = new Vector2List();
            v2dList.Add(new Vector2(this.WCtoViewManC(pt1)));
            v2dList.Add(new Vector2(this.WCtoViewManC(pt2)));
            v2dList.Add(new Vector2(this.WCtoViewManC(pt3)));
            v2dList.Add(new Vector2(this.WCtoViewManC(pt4)));

            // store all edges in a Poly2Ex
            Poly2Ex         poly = new Poly2Ex(new Poly2(v2dList, true));
            poly.Contours[0].Closed = true;

            V2DObject       v2dImage = new V2DImage(poly, fillProps, lineProps, objectBehaviorFlags, priority);
            this.InsertV2DObject(baseObject, v2dImage);
        }

        /// <summary>
        /// Insert an image into the 2D view which is associated to the given base object.
        /// </summary>
        public virtual void InsertImage(BaseObject baseObject,
                                        Vector3/*!*/ pt1, Vector3/*!*/ pt2, Vector3/*!*/ pt3, Vector3/*!*/ pt4,
                                        LineProperties/*!*/lineProps, FillProperties/*!*/fillProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertImage(baseObject, pt1, pt2, pt3, pt4, lineProps, fillProps,
                             objectBehaviorFlags, baseObject.DrawingPriority);
        }

        // [ ] poly
        /// <summary>
        /// Insert a multible contours Polygon 
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="poly"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertPoly3Ex(BaseObject/*!*/ baseObject, Poly3Ex/*!*/ poly,
                                          LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                          V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            int             contourIndex = 0;
            
            // init result polygon
            Poly2Ex         poly2d = new Poly2Ex();

            // Transform all contours of input polygon to global 2D - all symmetric constraints
            // are broken
            foreach (Poly3/*!*/contour in poly.Contours)
            {
                Poly2           poly2dC = new Poly2();

                //add contour points
                foreach (Vector3/*!*/point in contour.Points)
                {
                    // Transform to 2D Global
                    Vector2         v2 = new Vector2(this.WCtoViewManC(point));

                    // Check for doublets
                    if (poly2dC.Points.Count > 0)
                    {
                        // A repeated consecutive point aborts the whole insertion silently.
                        // Nothing of the polygon is drawn, not even its earlier contours.
                        if (Vector2.NearEqual(poly2dC.Points[poly2dC.Points.Count - 1], v2))
                            return;
                    }//if
                    // Add point
                    poly2dC.Points.Add(v2);

                }// foreach

                // Add contour to result
                if (poly.ContourIsHole(contourIndex++))
                    poly2d.AddHole(poly2dC);
                else
                    poly2d.AddContour(poly2dC);

            }//foreach

            // Insert Polygon to object view
            V2DObject       vObj;
            vObj = new V2DPolygon(poly2d, fillProps, lineProps, objectBehaviorFlags, priority);
            this.InsertV2DObject(baseObject, vObj);
        }

        /// <summary>
        /// Insert a multible contours Polygon
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="poly"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertPoly3Ex(BaseObject/*!*/ baseObject, Poly3Ex/*!*/ poly,
                                          LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                          V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoly3Ex(baseObject, poly, lineProps, fillProps,
                               objectBehaviorFlags, baseObject.DrawingPriority);
        }

        /// <summary>
        /// Insert a single contour polygon 
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="poly"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertPoly3(BaseObject/*!*/ baseObject, Poly3/*!*/ poly,
                                        LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            // init result polys
            Poly2Ex         poly2d = new Poly2Ex();
            Poly2           poly2dC = new Poly2();

            poly2dC.Closed = poly.Closed;
            //add contour points
            foreach (Vector3/*!*/point in poly.Points)
            {
                // Transform to 2D Global
                Vector2         v2 = new Vector2(this.WCtoViewManC(point));

                // Check for doublets
                if (poly2dC.Points.Count > 0)
                {
                    // As in the multi-contour version, one doublet discards the whole polygon, but
                    // here a warning is logged.
                    if (Vector2.NearEqual(poly2dC.Points[poly2dC.Points.Count-1], v2))
                    {
                        Logging.Log(this, "Geometrical Error", "Doublette in polygon", LoggingType.Warning);
                        return;
                    }
                }//if
                 // Add point
                int         iPts = poly2dC.Points.Add(v2);
            }//foreach
            // Add contour to result
            int     iPoly = poly2d.Contours.Add(poly2dC);

            // Insert Polygon to object view
            V2DObject       vObj;
            vObj = new V2DPolygon(poly2d, fillProps, lineProps, objectBehaviorFlags, priority);
            this.InsertV2DObject(baseObject, vObj);
        }

        /// <summary>
        /// Insert a single contour polygon
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="poly"></param>
        /// <param name="lineProps"></param>
        /// <param name="fillProps"></param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertPoly3(BaseObject/*!*/ baseObject, Poly3/*!*/ poly,
                                        LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoly3(baseObject, poly, lineProps, fillProps,
                             objectBehaviorFlags, baseObject.DrawingPriority);
        }

        public virtual void InsertPoly2Ex(BaseObject/*!*/ baseObject, Poly2Ex/*!*/ poly,
                                          LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                          V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            // Polygon empty ?
            if  (poly.ContourCount == 0 ||
                 (poly.ContourCount > 0 && poly.Contours[0].PointCount == 0))
            {
                Logging.Log(this, "Geometrical error", "Empty polygon", LoggingType.Warning);
                return;
            }
            //^
            V2DPolygon      vpg = new V2DPolygon(poly, fillProps, lineProps, objectBehaviorFlags, priority);
            this.InsertV2DObject(baseObject, vpg);
        }

        public virtual void InsertPoly2Ex(BaseObject/*!*/ baseObject, Poly2Ex/*!*/ poly,
                                          LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                          V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoly2Ex(baseObject, poly, lineProps, fillProps,
                               objectBehaviorFlags, baseObject.DrawingPriority);
        }

        public virtual void InsertPoly2(BaseObject/*!*/ baseObject, Poly2/*!*/ poly,
                                        LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            // Convert to Poly2Ex
            Poly2Ex         polyEx = new Poly2Ex();
            // Wrapping a single contour in a Poly2Ex lets it share the empty check and insertion
            // path of multi-contour polygons.
            int             iByte = polyEx.Contours.Add(poly);

            this.InsertPoly2Ex(baseObject, polyEx, lineProps, fillProps, objectBehaviorFlags, priority);
        }

        public virtual void InsertPoly2(BaseObject/*!*/ baseObject, Poly2/*!*/ poly,
                                        LineProperties/*!*/ lineProps, FillProperties/*!*/ fillProps,
                                        V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertPoly2(baseObject, poly, lineProps, fillProps,
                             objectBehaviorFlags, baseObject.DrawingPriority);
        }

        // [ ] text
        /// <summary>
        /// Insert a text tied to the given base object into the 2D view.
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="position"></param>
        /// <param name="text"></param>
        /// <param name="font"></param>
        /// <param name="worldHeight"> height of the text line in wc</param>
        /// <param name="worldWidth"> width of the text in wc</param>
        /// <param name="angle"> text drawing angle in wc [DEG]</param>
        /// <param name="color"></param>
        /// <param name="lineCount"> number of text lines</param>
        /// <param name="objectBehaviorFlags"></param>
        /// <param name="priority"></param>
        public virtual void InsertText(BaseObject/*!*/ baseObject, Vector3/*!*/position, string/*!*/text,
                                       Font/*!*/font, double worldHeight, double worldWidth,
                                       double angle, Color color, int lineCount,
                                       V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            Vector2     position2d = new Vector2(this.WCtoViewManC(position));
            V2DText     v2dText = new V2DText(position2d, text, font, worldHeight, worldWidth,
                                              angle, color, lineCount, objectBehaviorFlags, priority);
            this.SetViewToText(v2dText);

            //ok
            this.InsertV2DObject(baseObject, v2dText);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="position"></param>
        /// <param name="text"></param>
        /// <param name="font"></param>
        /// <param name="worldHeight"> height of the text line in wc</param>
        /// <param name="worldWidth"> width of the text in wc</param>
        /// <param name="angle"> text drawing angle in wc [DEG]</param>
        /// <param name="color"></param>
        /// <param name="lineCount"> number of text lines</param>
        /// <param name="objectBehaviorFlags"></param>
        public virtual void InsertText(BaseObject/*!*/ baseObject, Vector3/*!*/position, string/*!*/text,
                                       Font/*!*/font, double worldHeight, double worldWidth,
                                       double angle, Color color, int lineCount,
                                       V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertText(baseObject, position, text, font, worldHeight, worldWidth, angle, color, lineCount,
                            objectBehaviorFlags, baseObject.DrawingPriority);
        }

        public virtual void InsertText(BaseObject/*!*/ baseObject, Vector3/*!*/position, string/*!*/text,
                                       Font/*!*/ font, double worldHeight, double worldWidth,
                                       TextData textData,
                                       V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            Vector2     position2d = new Vector2(this.WCtoViewManC(position));
            // The line count is taken from the text itself, whereas the overloads with an explicit
            // count trust the caller.
            int         lineCount = V2DText.GetLineCount(text);
            V2DText     v2dText = new V2DText(position2d, text, font,
                                              worldHeight, worldWidth,
                                              textData.Scaled, 0.0,
                                              textData.Color, lineCount,
                                              textData.HAlign, textData.VAlign,
                                              objectBehaviorFlags, priority);
            this.SetViewToText(v2dText);

            //ok
            this.InsertV2DObject(baseObject, v2dText);
        }

        public virtual void InsertText(BaseObject/*!*/ baseObject, Vector3/*!*/position, string/*!*/text,
                                       Font/*!*/ font, double worldHeight, double worldWidth, TextData/*!*/textData,
                                       V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertText(baseObject, position, text, font, worldHeight, worldWidth, textData,
                            objectBehaviorFlags, baseObject.DrawingPriority);
        }

        public virtual void InsertText(BaseObject/*!*/ baseObject, Vector3/*!*/position, 
                                       TextProperties/*!*/textProps, double worldHeight, double worldWidth,
                                       V2DObjectBehaviorFlags objectBehaviorFlags)
        {
            this.InsertText(baseObject, position, textProps, worldHeight, worldWidth,
                            objectBehaviorFlags, baseObject.DrawingPriority);
        }

        public virtual void InsertText(BaseObject/*!*/ baseObject, Vector3/*!*/position, 
                                       TextProperties/*!*/textProps, double worldHeight, double worldWidth,
                                       V2DObjectBehaviorFlags objectBehaviorFlags, int priority)
        {
            Vector2     position2d = new Vector2(this.WCtoViewManC(position));
            V2DText     v2dText = new V2DText(position2d, textProps.Text, textProps.Font,
                                              worldHeight, worldWidth,
                                              textProps.TextData.Scaled, textProps.Angle,
                                              textProps.Color, textProps.LineCount,
                                              textProps.TextData.HAlign, textProps.TextData.VAlign,
                                              objectBehaviorFlags, priority);
            this.SetViewToText(v2dText);

            //ok
            this.InsertV2DObject(baseObject, v2dText);
        }
        #endregion ..............................................................................
        #region 2D Primitives Manipulation .....................................................

        /// <summary>
        /// Insert V2DObject
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="v2dObject"></param>
        public virtual void InsertV2DObject(BaseObject/*!*/baseObject, V2DObject v2dObject)
        {
            if (baseObject == null)
                throw new ArgumentNullException("baseObject");
            if (v2dObject == null)
                throw new ArgumentNullException("v2dObject");
            //^
            // Set the object owner
            v2dObject.Owner = baseObject;

            // Update dicts
            V2DObjectList   v2dObjectList;
            // The list for a base object is created on first insert. This keeps the rule that
            // dictionary values are never null.
            v2dObjectList = (V2DObjectList)this.baseObjV2dObjListDict[baseObject];
            if (v2dObjectList == null)
            {
                // Construct List
                v2dObjectList = new V2DObjectList();
                // Add list
                this.baseObjV2dObjListDict.Add(baseObject, v2dObjectList);
            }//if
            // Add object to list
            v2dObjectList.Add(v2dObject);
            // Set invalidation rect
            if (accumulateUpdates)
            {
                // Get the bounding box
                V2DBoundingBox  bBox = v2dObjectList.GetDrawingRect(this, null);
                // Add it to the list of invalidation rects.
                invalidationRects.Add(bBox);
            }
        }

        /// <summary>
        /// Insert V2DObject
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="v2dObjectList"></param>
        public virtual void InsertV2DObjectList(BaseObject/*!*/baseObject, V2DObjectList/*!*/v2dObjectList)
        {
            // The owner is set on every contained object before the list is merged, so hit tests
            // find the right base object.
            if (baseObject == null)
                throw new ArgumentNullException("baseObject");
            if (v2dObjectList == null)
                throw new ArgumentNullException("v2dObjectList");
            //^
            // Promot the owner of contained objects
            v2dObjectList.PromoteOwner(baseObject);

            // Update dicts
            V2DObjectList   v2dObjects = (V2DObjectList) this.baseObjV2dObjListDict[baseObject];
            if (v2dObjects == null)
            {
                // Construct List
                v2dObjects = new V2DObjectList();
                // Add list
                this.baseObjV2dObjListDict.Add(baseObject, v2dObjects);
            }//if
            // Add list to list
            v2dObjects.AddRange(v2dObjectList);
            // Set invalidation rect
            if (accumulateUpdates)
            {
                // Get the bounding box
                V2DBoundingBox  bBox = v2dObjects.GetDrawingRect(this, null);
                // Add it to the list of invalidation rects.
                int             result = this.invalidationRects.Add(bBox);
            }
        }

        /// <summary>
        /// The dictionary is ordered by a drawing priority comparer. The entry is therefore taken
        /// out before the priority changes and added back afterwards, so the key's sort position is
        /// never changed while it sits in the dictionary. If the base object has no representation
        /// here, its priority is left untouched.
        /// </summary>
        public override void ChangeBaseObjectDrawingPriority(BaseObject/*!*/baseObject, int priority)
        {
            if (baseObject == null)
                throw new ArgumentNullException("baseObject");
            //^

            V2DObjectList   v2dObjectList = (V2DObjectList) this.baseObjV2dObjListDict[baseObject];

            // Update dicts
            if (v2dObjectList != null)
            {
                // Remove base object
                this.baseObjV2dObjListDict.Remove(baseObject);
                // change priority
                baseObject.DrawingPriority = priority;
                // Insert base object again
                this.baseObjV2dObjListDict.Add(baseObject, v2dObjectList);
            }
            // Set invalidation rect
            if (v2dObjectList != null && this.accumulateUpdates)
            {
                // Get the bounding box
                V2DBoundingBox  bBox = v2dObjectList.GetDrawingRect(this, null);
                // Add it to the list of invalidation rects.
                int             result = this.invalidationRects.Add(bBox);
            }
        }
        #endregion ..............................................................................
        #region 2D Primitives Search ...........................................................

        public virtual V2DObjectCollList V2DObjectsContainingPoint(ViewMap2D viewMap,
                                                                   Vector2/*!*/point)
        {
            if (point == null)
                throw new BaseArgumentNullException("point");
            //^
            V2DObjectCollList list = new V2DObjectCollList();
            foreach (BaseObjectV2DObjectListPair/*!*/pair in this.ObjectV2DDictionary)
            {
                V2DObjectList v2dObjectList = pair.Value;
                // Any object matches
                if (v2dObjectList.IsInfinite)
                {
                    foreach (V2DObject/*!*/obj in v2dObjectList)
                    {
                        // Lists that contain infinite objects cannot be skipped by their combined
                        // extent. Each object is tested on its own, and infinite ones always
                        // match.
                        if (obj.Infinite)
                            list.Add(obj);
                        else
                        {
                            if (obj.GetDrawingRect(this, viewMap).PointInside(point))
                                list.Add(obj);
                        }//if
                    }//foreach
                    continue;
                }//if
                // finite object
                if (v2dObjectList.GetDrawingRect(this, viewMap).PointInside(point))
                {
                    foreach (V2DObject/*!*/obj in v2dObjectList)
                    {
                        if (obj.GetDrawingRect(this, viewMap).PointInside(point))
                            list.Add(obj);
                    }// foreach
                }//if
            }//foreach

            // Null rather than an empty list signals that no object was found.
            if (list.Count <= 0)
                list = null;
            return list;
        }

        /// <summary>
        /// Get all the v2d objects which intersect the given bounding box
        /// </summary>
        /// <param name="viewMap">viewMap this takes place in, may be null</param>
        /// <param name="bBox"></param>
        /// <returns></returns>
        public virtual V2DObjectCollList V2DObjectsIntersecting(ViewMap2D viewMap, BBox2/*!*/bBox,
            bool snapableObjectsOnly)
        {
            if (bBox == null)
                throw new BaseArgumentNullException("bBox");
            //^
            V2DObjectCollList list = new V2DObjectCollList();
            foreach (BaseObjectV2DObjectListPair/*!*/pair in this.ObjectV2DDictionary)
            {
                V2DObjectList v2dObjectList = pair.Value;
                // Any object matches
                if (v2dObjectList.IsInfinite)
                {
                    foreach (V2DObject/*!*/obj in v2dObjectList)
                    {
                        if (obj.Infinite)
                            list.Add(obj);
                        else
                        {
                            if (obj.GetDrawingRect(this, viewMap).Intersect(bBox))
                                list.Add(obj);
                        }//if
                    }//foreach
                    continue;
                }//if
                // finite object
                if (v2dObjectList.GetDrawingRect(this, viewMap, snapableObjectsOnly).Intersect(bBox))
                {
                    foreach (V2DObject/*!*/obj in v2dObjectList)
                    {
                        if (snapableObjectsOnly && !obj.Snapable)
                            continue;
                        if (obj.GetDrawingRect(this, viewMap).Intersect(bBox))
                            list.Add(obj);
                    }// foreach
                }//if
            }//foreach
            
            if (list.Count <= 0)
                list = null;
            return list;
        }
        #endregion ..............................................................................
        #region 2D Geometry Extraction .........................................................

        /// <summary>
        /// Gets the 2D geometry of every V2DObjectList tied as value to to given base object key
        /// all lines being translated in view manager coordinates.
        /// </summary>
        /// <param name="baseObject">the base object whose requested geometry is to be generated.</param>
        /// <returns>an array of lines of the two-dimensional representation of the base model object;
        /// the lines are oriented in view manager coordinates.</returns>
        public virtual Line2List Get2DLines(BaseObject/*!*/ baseObject)
        {
            if (baseObject == null)
                throw new BaseArgumentNullException("baseObject");
            //^
            Line2List       lines = new Line2List();

            V2DObjectList   v2dObjs = (V2DObjectList)this.baseObjV2dObjListDict[baseObject];
            if (v2dObjs != null)
                lines.AddRange(v2dObjs.GetLines());

            return lines;
        }
        #endregion ..............................................................................
        #endregion ..............................................................................
        #region Serialization ..................................................................

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            
            info.AddValue("scale", this.scale);
            // Only the view manager to world matrix is written. The deserializing constructor
            // computes its inverse.
            info.AddValue("matrixC_WC", this.matrixViewManC_WC);
            info.AddValue("reprFlags", this.reprFlags);
        }

        public override void OnDeserializationFinished()
        {
            base.OnDeserializationFinished();
        }

        public override void OnDeserialization(object sender)
        {
            base.OnDeserialization(sender);
        }
        #endregion ..............................................................................
        #region Clonable Members ...............................................................

        /// <summary>
        /// Clone this object.
        /// </summary>
        /// <returns>A new Clone object.</returns>
        public override object/*!*/Clone()
        {
            ViewMan2D   vm = new ViewMan2D(this);
            // A clone gets its own id so it is never confused with the view manager it was copied
            // from.
            vm.viewManGuid = Guid.NewGuid();
            return vm;
        }
        #endregion ..............................................................................
        #region Object Searching ...............................................................
        
        /// <summary>
        /// Finds out which base object is hit at the specified point given in view manager
        /// coordinates. If the detection arguments ask for the nearest object, the object whose
        /// outline or centroid lies closest to the point is chosen.
        /// </summary>
        /// <returns> the object found; otherwise null.
        /// </returns>
        private BaseObject ObjectUnderCursor(Vector2/*!*/point, ObjectDetectionArgs args)
        {
            if (args != null)
            {
                // find the nearest one
                if (args.FindNearest == true)
                {
                    // In nearest mode, every object under the point competes. The winner is the
                    // one with the smallest distance from the point to either an edge of its 2D
                    // outline or its centroid.
                    BaseObjectCollList  listOfObjects = ObjectsUnderCursor(point, args);
                    if (listOfObjects == null)
                        return null;
                    if (listOfObjects.Count== 1)
                        return listOfObjects[0] as BaseObject;
                    else if (listOfObjects.Count > 1)
                    {
                        // check every member for poly edges nearest
                        double          minDist = double.MaxValue;
                        // If no candidate yields a usable edge or centroid, the first object in
                        // the list, which is the topmost, is returned.
                        BaseObject      minMember = listOfObjects[0] as BaseObject;
                        foreach(IBaseObject/*!*/iBaseObject in listOfObjects)
                        {
                            Poly2   poly = iBaseObject.GetPoly2D(this);
                            if (poly != null)
                            {
                                int     nPoints = poly.Points.Count;
                                for (int i = 0; i < nPoints; i++)
                                {
                                    // The modulo wraps the last point back to the first, so the
                                    // closing edge is always tested, even for an open polygon. For
                                    // 4 points the edges are 0-1, 1-2, 2-3 and 3-0.
                                    int     j = (i + 1) % nPoints;
                                    double      lambda = 0;
                                    Vector2     closestPoint = Vector2.SounderPoint(point,
                                                                                    poly.Points[i], poly.Points[j], ref lambda);
                                    if (closestPoint != null)
                                    {
                                        // A foot point is only used when it lies on the segment
                                        // itself within 0.0001. Projections that fall beyond an
                                        // edge's end points are ignored.
                                        if (Vector2.IsPointOnLine(closestPoint, poly.Points[i], poly.Points[j], 0.0001))
                                        {
                                            double  dist = point.GetDistanceTo(closestPoint);
                                            if (dist < minDist)
                                            {
                                                minDist = dist;
                                                minMember = iBaseObject as BaseObject;
                                            }//if
                                        }//if
                                    }//if
                                }// for
                                // or the center ?
                                Vector2     theCenter = poly.GetCentroid();
                                // it is valid ?
                                if (theCenter != null)
                                {
                                    double  distToCenter = point.GetDistanceTo(theCenter);
                                    if (distToCenter < minDist)
                                    {
                                        minDist = distToCenter;
                                        minMember = iBaseObject as BaseObject;
                                    }
                                }
                            }//if
                        }//foreach
                        return minMember;
                    }
                    else
                        return null;
                }
            }//if    

            // go thru whole list and collect objects
            foreach (BaseObjectV2DObjectListPair/*!*/pair in this.baseObjV2dObjListDict)
            {
                BaseObject  baseObject = pair.Key;
                if (baseObject == null)
                    continue;

                try
                {
                    if (args != null)
                    {
                        // check base object type
                        if (!args.Matches(baseObject))
                            continue;//foreach
                    }//if

                    Poly2           poly = baseObject.GetPoly2D(this);
                    
                    // no 2D poly for that!
                    if (poly == null)
                        continue; //foreach

                    // An open outline encloses no area. It is widened into a closed band using the
                    // hit radius so that a point near the line counts as inside. Without detection
                    // args, an open outline is tested as it is.
                    if (poly.Closed == false && args != null)
                        poly = poly.CreateBoundingPolygon(args.HitRadius);

                    
                    // check for inclusion
                    if (poly.IsPointInside(point, true, true))
                        return baseObject;
                }
                catch (Exception ex)
                {
                    Logging.Log(this, "Object hit detection error:\n", ex.Message, LoggingType.Error);
                }
            }//foreach
            return null;
        }

        /// <summary>
        /// Collects all objects whose 2D outline contains the given point, topmost first.
        /// </summary>
        /// <param name="point"></param>
        /// <param name="args"></param>
        /// <returns>the objects found; null if none.</returns>
        private BaseObjectCollList ObjectsUnderCursor(Vector2/*!*/point, ObjectDetectionArgs args)
        {
            BaseObjectCollList listOfObjects = new BaseObjectCollList();
            foreach (BaseObjectV2DObjectListPair/*!*/pair in this.baseObjV2dObjListDict)
            {
                BaseObject  baseObject = pair.Key;
                if (baseObject == null)
                    continue;
                // A failure on one object is logged and that object is skipped, so one bad outline
                // cannot stop the search.
                try
                {
                    if (args != null)
                    {
                        if (!args.Matches(baseObject))
                            continue;//foreach
                    }//if
                    
                    Poly2       poly = baseObject.GetPoly2D(this);
                    if (poly == null)
                        continue; //foreach

                    // The same rule as the single-object search applies: open outlines are widened
                    // by the hit radius only when detection args are given.
                    if (poly.Closed == false && args != null)
                        poly = poly.CreateBoundingPolygon(args.HitRadius);

                    if (poly.IsPointInside(point, true, true))
                    {
                        int     result = listOfObjects.Add(baseObject);
                    }
                }
                catch (Exception ex)
                {
                    Logging.Log(this, "Object hit detection error:\n", ex.Message, LoggingType.Error);
                }
            }//foreach
            // reverse the order, topmost first
            if (listOfObjects.Count > 0)
            {
                // The dictionary is kept sorted by drawing priority, so later entries are drawn on
                // top. Reversing puts the topmost object first, as the summary of the public
                // ObjectsUnderCursor overloads promises.
                listOfObjects.Reverse();
                return listOfObjects;
            }
            return null;
        }

        /// <summary>
        /// Get the list of objects (collBaseObjectL) with lines (centerline or border
        /// lines) that are intersected by the given world line
        /// </summary>
        /// <param name="l"></param>
        /// <param name="filterType">filter for special type, null means all</param>
        /// <returns></returns>
        private BaseObjectCollList ObjectsIntersectedByLine(Line2/*!*/l, Type filterType)
        {
            BaseObjectCollList theList = new BaseObjectCollList();
            
            // for all objects
            foreach (BaseObjectV2DObjectListPair/*!*/pair in this.baseObjV2dObjListDict)
            {
                BaseObject  bo = pair.Key;
                if (bo == null)
                    continue;
                // filter for type ?
                if (filterType != null)
                {
                    // The filter accepts the exact type and its subclasses. A null filter accepts
                    // every object.
                    if (! (bo.GetType() == filterType || 
                           bo.GetType().IsSubclassOf(filterType)))
                    {
                        continue;   // for each base object
                    }
                }//if
                
                // for all lines of object            
                Poly2       poly2d = bo.GetPoly2D(this);
                if (poly2d == null)
                    continue;
                for (int i = 0, nEdges = poly2d.EdgeCount; i < nEdges; i++)
                {
                    Line2   edge = poly2d.GetEdge(i);
                    Intersection2.LineIntersectionResult res;
                    res = Intersection2.IntersectionTwoLines(l, edge);
                    if (res.Hit)
                    {
                        // Only a single crossing point counts as a hit. Collinear overlaps do not
                        // select the object. The break keeps each base object at most once.
                        if (res.Type != Intersection2.LineIntersectionType.None)
                        {
                            // add to result, comparator will do sorting
                            int     result = theList.Add(bo);
                            break;      // next base object
                        }//if
                    }//if
                }//for all lines
            }//foreach

            return theList.Count > 0 ? theList as BaseObjectCollList: null;
        }


        /// <summary>
        /// Gets all intersections points of the given 3D line with the
        /// line segments of the measure intersection line provider in 3D.
        /// </summary>
        /// <param name="baseObject">the model object whose measuring geometry shall be intersected</param>
        /// <param name="l">the 3D line segment to be intersected</param>
        /// <returns> the list of intersection points given in 3D coordinates;
        /// null if no intersection occurred.</returns>
        private Vector3List GetMeasureIntersectionPoints(BaseObject/*!*/ baseObject, Line3/*!*/ l)
        {
            // It has to be an mil_provider to go any further
            IMeasureIntersectionLinesProvider   mil_provider = baseObject as IMeasureIntersectionLinesProvider;
            if (mil_provider == null)
                return null;

            Vector3List         intPoints = new Vector3List();
            // transform 3d line in 2d line
            Vector2/*!*/        p1 = new Vector2(this.WCtoViewManC(l.p1));
            Vector2/*!*/        p2 = new Vector2(this.WCtoViewManC(l.p2));
            Line2/*!*/          l2d = new Line2(p1, p2);

            // Intersect 2d line with all measure lines
            foreach (Line3/*!*/ml in mil_provider.MeasureIntersectionLines)
            {
                // transform 3d measure line in 2d line
                Vector2/*!*/    ml1 = new Vector2(this.WCtoViewManC(ml.p1));
                Vector2/*!*/    ml2 = new Vector2(this.WCtoViewManC(ml.p2));
                //^
                Line2           ml2d = new Line2(ml1, ml2);
                // check for intersection
                Intersection2.LineIntersectionResult    li;
                li = Intersection2.IntersectionTwoLines(l2d, ml2d);
                if (li.Hit)
                {
                    // The intersection is found in the view plane and mapped back to world
                    // coordinates. The depth along the view direction is therefore that of the
                    // view plane, not of the measure line.
                    if (li.Type != Intersection2.LineIntersectionType.None)
                    {
                        // we drop the z-coordinate -> transform to WC (ONE HINT!!!) check for doublettes 
                        Vector3             isector = this.ViewManCtoWC(new Vector3(li.IntersectionPoint));
                        // Do checking
                        bool                matchNotFound = true;
                        // Points that are near-equal to one already found are dropped, so
                        // adjoining measure lines sharing a corner yield one point.
                        foreach (Vector3/*!*/theISector in intPoints)
                        {
                            if (theISector.NearEqual(isector))
                            {
                                matchNotFound = false;
                                break;
                            }//if
                        }//foreach
                        if (matchNotFound)
                            intPoints.Add(isector);
                    }//if
                }//if
            }//foreach

            // Null rather than an empty list signals that nothing was hit.
            return intPoints.Count > 0 ? intPoints as Vector3List : null;
        }

        /// <summary>
        /// Tags the text with the first view of this view manager, if there is one.
        /// </summary>
        /// <param name="v2dText"></param>
        private void SetViewToText(V2DText v2dText)
        {
            if (v2dText != null)
            {
                // The text is tied to the first view, if any, presumably for measuring its screen
                // size. Texts inserted before any view exists stay untagged.
                if (Count > 0)
                    v2dText.Tag = this[0].View;
            }
        }
        /// <summary>
        /// Rebuilds every representation, so that changed view settings (scale, clipping,
        /// representation flags) take effect on the objects already shown.
        /// </summary>
        public virtual void ReInsertAllObjects()
        {
            RemoveAllObjects(true);
            InsertAllObjects();
        }
        #endregion ..............................................................................
    }// class ViewMan2D
}
