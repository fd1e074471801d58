/*
 * Base for multi-point tools that place an element into a ceiling. On each mouse move it looks for
 * a BaseCeiling under the cursor on the active foil and reacts to entering, leaving or switching
 * ceilings. For a ceiling found, it raises the cursor point to the middle of the ceiling's
 * thickness and pushes it so the element's top-view box stays inside the ceiling's bounding box;
 * validPosition is cleared when a box corner falls outside the contour. The hovered ceiling is
 * shown transparent until it is left or the tool is deactivated, and deactivation also disposes
 * the cursoring element.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Windows.Forms;
using Brivelin.CyGUI.Base;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Ceiling;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.CyAEC.Elements.Ceiling
{
    public abstract class CeilingElementTool : ToolNPoints
    {
        #region member variables

        /// <summary>
        /// The element that follows the cursor; ValidatePosition requires it to be a BaseOpening.
        /// </summary>
        protected BConstructionalElement cursoringObject;

        /// <summary>
        /// The ceiling under the cursor at the last mouse move, or null.
        /// </summary>
        protected BaseCeiling insertionCeiling;

        /// <summary>
        /// Result of the last ValidatePosition run; it is set true before each check.
        /// </summary>
        protected bool validPosition;

        #endregion

        #region constructor/destructor

        public CeilingElementTool(Document doc, BFoil foil, string undoText, Cursor cursor,
                                  ExclusiveMode exclusiveMode,
                                  int numberOfPoints)
            : base(doc, foil, undoText, cursor, exclusiveMode, numberOfPoints)
        {
            cursoringObject = null;

            insertionCeiling = null;
        }

        #endregion // constructor/destructor

        #region properties

        /// <summary>
        /// Returns the cursoring element.
        /// </summary>
        /// <value>The cursoring element.</value>
        public BConstructionalElement CursoringObject
        {
            get
            {
                return cursoringObject;
            }
        }

        /// <summary>
        /// Returns the ceiling wherein the cursoring element inserts.
        /// </summary>
        /// <value>The insertion ceiling.</value>
        public BaseCeiling InsertionCeiling
        {
            get
            {
                return insertionCeiling;
            }
        }

        #endregion properties

        #region member functions

        #region ITool

        /// <summary>
        /// Returns the properties collection of the cursoring object
        /// or <c>null</c>.
        /// </summary>
        /// <value>The properties.</value>
        public override BasePropertiesCollList Properties
        {
            get
            {
                if (cursoringObject != null)
                {
                    return cursoringObject.Properties;
                }

                return null;
            }
        }

        /// <summary>
        /// The cursor is cleared before UpdateCursor changes it and drawn again afterwards.
        /// </summary>
        public override void ToggleInputMode()
        {
            base.ToggleInputMode();

            this.UpdateAllViews(ViewUpdateReason.ClearCursor);

            this.UpdateCursor();

            this.UpdateAllViews(ViewUpdateReason.DrawCursor);
        }

        public override void OnDeactivate()
        {
            base.OnDeactivate();

            if (insertionCeiling != null)
            {
                insertionCeiling.TransparentVisualization = false;
            }

            // Disposed and set to null, so no cursoring element remains after deactivation.
            if (cursoringObject != null)
            {
                cursoringObject.Dispose();
                cursoringObject = null;
            }
        }

        /// <summary>
        /// When the dialog is confirmed with OK, the edited properties are applied back to the
        /// cursoring element. This needs cursoringObject to be set, since Properties is null
        /// otherwise.
        /// </summary>
        public override void Menu_PropertiesClick(object sender, DialogEventArgs e)
        {
            base.Menu_PropertiesClick(sender, e);

            if (e.DialogResult == DialogResult.OK)
            {
                bool result = cursoringObject.ApplyDataToObject(
                    this.Properties, null);
            }
        }

        /// <summary>
        /// Tool callback upon "MouseMove" event
        /// </summary>
        public override Tool.Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
        {
            var result = base.OnMouseMove(sender, e, viewMap);

            // The previous ceiling is kept to tell entering, leaving, switching and moving within
            // the same ceiling apart.
            BaseCeiling lastInsertionCeiling = insertionCeiling;

            var detectionArgs =
                new ObjectDetectionArgs();
            detectionArgs.IncludeTypes.Add(typeof(BaseCeiling));
            detectionArgs.ActiveFoil = foil;
            insertionCeiling = viewMap.ObjectUnderCursor(
                new Point(e.X, e.Y), detectionArgs) as BaseCeiling;

            bool update = false;
            // Entering and switching set the insertion parent and position without their own
            // redraws, then mark update. Leaving only resets the old ceiling. Staying on the same
            // ceiling repositions with its own cursor clear and redraw.
            if (lastInsertionCeiling == null)
            {
                if (insertionCeiling != null)
                {
                    OnEnteringCeiling();

                    OnChangingPosition(false);
                    update = true;
                }
            }
            else if (insertionCeiling == null)
            {
                OnLeavingCeiling(lastInsertionCeiling);
                update = true;
            }
            else if (lastInsertionCeiling != insertionCeiling)
            {
                OnLeavingCeiling(lastInsertionCeiling);
                OnEnteringCeiling();

                OnChangingPosition(false);
                update = true;
            }
            else
            {
                OnChangingPosition(true);
            }

            if (update)
            {
                this.UpdateAllViews(ViewUpdateReason.ReplaceCursor);

                this.UpdateCursor();

                this.UpdateAllViews(ViewUpdateReason.ReplaceCursor);
            }

            // The tool reports Done whatever the base call returned.
            return Tool.Result.Done;
        }

        #endregion // ITool

        /// <summary>
        /// Attaches the cursoring element, if it is an AECElement, to the new ceiling and shows
        /// that ceiling transparent; insertionCeiling must already be set.
        /// </summary>
        protected virtual void OnEnteringCeiling()
        {
            var obj = cursoringObject as AECElement;
            if (obj != null)
            {
                obj.SetInsertionParent(insertionCeiling);
            }

            insertionCeiling.TransparentVisualization = true;
        }

        protected virtual void OnLeavingCeiling(BaseCeiling lastInsertionCeiling)
        {
            var obj = cursoringObject as AECElement;
            if (obj != null)
            {
                obj.SetInsertionParent(null);
            }

            lastInsertionCeiling.TransparentVisualization = false;
        }

        /// <summary>
        /// With updateViews, the cursor is cleared before the point moves and redrawn after, so the
        /// old position is not left on screen.
        /// </summary>
        protected virtual void OnChangingPosition(bool updateViews)
        {
            if (updateViews)
            {
                this.UpdateAllViews(ViewUpdateReason.ClearCursor);
            }

            // For example, a working plane at z 0 with ceiling level 2.5 and thickness 0.2 gives z
            // = 2.6, halfway through the thickness above the level.
            currentPoint.z = foil.WorkingPlane.PlanePoint.z +
                                insertionCeiling.CeilingProps.Level + 0.5 * insertionCeiling.Thickness;

            validPosition = true;

            this.ValidatePosition();

            if (updateViews)
            {
                this.UpdateAllViews(ViewUpdateReason.DrawCursor);
            }
        }

        protected virtual void UpdateCursor()
        {
        }

        /// <summary>
        /// Pushes currentPoint by the same amounts as the box, first along y and then along x, so
        /// the element's box lies within the contour's bounding box in world coordinates. When the
        /// box is larger than the ceiling's, the later min check decides which side it sits on.
        /// Only the four corners of the resulting box are then tested against the contour.
        /// </summary>
        protected virtual void ValidatePosition()
        {
            Poly2 opening = new Poly2(
                (this.CursoringObject as BaseOpening).GetTopViewPoly());
            BBox2 bbox = opening.GetBBox();
            opening.Translate(
                currentPoint.x, currentPoint.y);
            bbox = opening.GetBBox();

            // The contour box is shifted by the translation part of the ceiling's transformation
            // so it can be compared with the world-placed opening box.
            var ceilingProj = insertionCeiling.Contour.GetBBox();
            var ceilingTranslation = new Vector2(insertionCeiling.Transformation.ExtractTranslate());
            ceilingProj.Translate(ceilingTranslation);

            if (bbox.max.y > ceilingProj.max.y)
            {
                currentPoint.y += ceilingProj.max.y - bbox.max.y;
                bbox.Translate(0.0, ceilingProj.max.y - bbox.max.y);
            }
            if (bbox.min.y < ceilingProj.min.y)
            {
                currentPoint.y += ceilingProj.min.y - bbox.min.y;
                bbox.Translate(0.0, ceilingProj.min.y - bbox.min.y);
            }
            // For example, with the ceiling at x 0 to 5 and the box at x 4.2 to 5.6, the max check
            // moves currentPoint.x and the box by -0.6, giving 3.6 to 5.0; the min check then
            // changes nothing.
            if (bbox.max.x > ceilingProj.max.x)
            {
                currentPoint.x += ceilingProj.max.x - bbox.max.x;
                bbox.Translate(ceilingProj.max.x - bbox.max.x, 0.0);
            }
            if (bbox.min.x < ceilingProj.min.x)
            {
                currentPoint.x += ceilingProj.min.x - bbox.min.x;
                bbox.Translate(ceilingProj.min.x - bbox.min.x, 0.0);
            }

            // The contour is in the ceiling's local coordinates, so the box is moved back by the
            // ceiling translation before its corners are tested.
            bbox.Translate(-ceilingTranslation.x, -ceilingTranslation.y);

            Vector2 vertex1 = new Vector2(bbox.min.x, bbox.max.y);
            Vector2 vertex2 = new Vector2(bbox.max.x, bbox.max.y);
            Vector2 vertex3 = new Vector2(bbox.min.x, bbox.min.y);
            Vector2 vertex4 = new Vector2(bbox.max.x, bbox.min.y);

            // A corner outside the contour, such as a non-rectangular contour can leave inside its
            // bounding box, marks the position invalid without moving the point.
            if (insertionCeiling.Contour.IsPointInside(vertex1, true, true) == false ||
                insertionCeiling.Contour.IsPointInside(vertex2, true, true) == false ||
                insertionCeiling.Contour.IsPointInside(vertex3, true, true) == false ||
                insertionCeiling.Contour.IsPointInside(vertex4, true, true) == false)
            {
                validPosition = false;
            }
        }

        #endregion // Member Functions
    }
}
