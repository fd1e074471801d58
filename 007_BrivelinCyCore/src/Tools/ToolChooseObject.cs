/*
 * Lets the user pick an existing object as a nestable one-click tool. When CurrentObject changes,
 * any BConstructionalElement losing or gaining the selection has its transparency toggled and is
 * re-inserted into the 3D view manager. The same change clears the per-view cursor outline cache.
 * ModifyCursorOnReplace then rebuilds the outline once per 2D view map, and a click returns the
 * current object as the tool result.
 */
using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyCore.Tools
{
    public class ToolChooseObject : ToolOnePoint
    {
        #region Member Variables

        protected BaseObject currentObject = null;
        protected ObjectDetectionArgs detectionArgs = null;

        /// <summary>
        /// View maps whose cursor outline already matches currentObject; cleared whenever the
        /// selection changes.
        /// </summary>
        private IList<IViewMapGeo> viewMapsCursor = new List<IViewMapGeo>();

        #endregion

        #region Constructors and Destructors

        public ToolChooseObject(Document doc, BFoil foil, string undoText)
            : base(doc, foil, undoText, null, ExclusiveMode.Nestable)
        {
            this.restrictToWorkingPlane = false;
            this.currentObject = null;
            this.detectionArgs = new ObjectDetectionArgs();
            this.detectionArgs.ActiveFoil = this.foil;

            // Candidate points pass through this constraint via the tool's constraint stack.
            this.ToolConstraintStack.Push(new ToolConstraintChooseObject());

            // The base receives a null cursor; the choose-object cursor is assigned here once the
            // tool exists.
            cursor = new CursorChooseObject(this);
        }

        #endregion

        #region Properties

        public ObjectDetectionArgs DetectionArgs
        {
            get { return detectionArgs; }
        }

        internal BaseObject CurrentObject
        {
            get { return currentObject; }
            set
            {
                // The same reference means nothing to update, so repeated assignments skip the
                // view-manager work.
                if (!Object.ReferenceEquals(this.currentObject, value))
                {
                    Type type = typeof(ViewMan3D);
                    Object temp = this.currentObject;
                    //if temp was BConstructionalElement (transparency of preselected objects) 
                    if (temp is BConstructionalElement baseObject)
                    {
                        // The previous element is returned to normal visualization by removing it
                        // from the ViewMan3D managers, switching transparency off and inserting it
                        // again.
                        baseObject.Document.ViewManRemove(baseObject, true, type);

                        baseObject.TransparentVisualization = false;
                        baseObject.Document.ViewManInsert(baseObject, true, type);
                    }

                    this.currentObject = value;
                    temp = this.currentObject;
                    //if temp is BConstructionalElement
                    if (temp is BConstructionalElement element)
                    {
                        element.Document.ViewManRemove(element, true, type);

                        element.TransparentVisualization = true;
                        element.Document.ViewManInsert(element, true, type);
                    }
                    // Forces every view map to rebuild its outline on its next
                    // ModifyCursorOnReplace call.
                    this.viewMapsCursor.Clear();

                    this.OnCurrentObjectChanged();
                }
            }
        }

        #endregion

        #region Overridden methods

        protected virtual void OnCurrentObjectChanged()
        { }

        protected virtual void UpdateCursor(IViewMapGeo viewMap)
        {
            // Outlines are built only for 2D view maps whose ViewMan is a ViewMan2D.
            if (!(viewMap is ViewMap2D)) return;

            ViewMan2D viewMan = viewMap.ViewMan as ViewMan2D;
           
            if (viewMan == null) return;

            // Cleared before the null check so that an empty selection leaves no outline behind.
            this.cursor.Lines3DClear();

            if (this.currentObject == null) return;

            BConstructionalElement activeObject = this.currentObject as BConstructionalElement;
            if (activeObject != null)
            {
                // Face polygons are built from the solids on first use and stay on the element for
                // later calls.
                if (activeObject.FacesPolys.Count == 0)
                {
                    foreach (Brivelin.CySolid.Solid s in activeObject.Solids)
                       activeObject.FacesPolys.AddRange(s.FacesPolys());
                }

                this.cursor.Lines3DAddPolys(activeObject.FacesPolys);
            }
            else
            {
                // Other objects use their 2D representation in the view manager; each line is
                // lifted to 3D and mapped into view-manager coordinates.
                V2DObjectList vObj = viewMan.ObjectV2DDictionary[this.currentObject];

                if (vObj != null)
                {
                    foreach (Line2 obj in vObj.GetLines())
                        this.cursor.Lines3DAddLine(viewMan.WCtoViewManC(new Line3(obj)));
                }
            }
        }

        public override void OnDeactivate()
        {
            base.OnDeactivate();
            // Resetting through the property restores the last highlighted element's normal
            // visualization.
            CurrentObject = null;
        }
        protected override Result TransferPoint(Vector3 point)
        {
            base.TransferPoint(point);

            // With a current object the click finishes with it as the result; otherwise the tool
            // keeps waiting for another point.
            if (this.currentObject != null)
            {
                resultingObject = currentObject;
                return Result.Object;
            }

            return Result.GoOn;
        }

        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            if (!viewMapsCursor.Contains(viewMap))
            {
                UpdateCursor(viewMap);
                viewMapsCursor.Add(viewMap);
            }
        }

        public override void SetStatusbarText()
        {
            Application.StatusbarText = ResourceHelper.GetString("CHOOSEOBJECT-TOOL_STATUS");
        }
        #endregion

    }
}
