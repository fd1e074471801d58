/*
 * Lets the user draw polygon super elements in a PsiTherm detail, moving each clicked point onto a
 * nearby vertex of the detail's existing super element contours. The constructor fetches or
 * creates the fill and super element properties, finds the detail element and caches the contours
 * of its polygon and rectangle super elements. When the base polygon tool reports Finished through
 * a key, a click or Finish, TransferShape shows the properties dialog and TransferForSuperElement
 * inserts the element. The polygon points are then cleared so the tool stays active for the next
 * polygon. Cancelling the dialog returns Finished and inserts nothing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    internal class SuperElementPolyTool : Brivelin.CyCore.Tools.ToolPolygon
    {
        #region Private Field Members
        /// <summary>
        /// Fill properties handed to every created element; before insertion their fill is
        /// overwritten from the material fill style in m_superProps.
        /// </summary>
        private Filled2DProperties m_fillProps;
        /// <summary>
        /// Shared between the dialog and the inserted element; accepted dialog values are copied
        /// back here, so the next polygon starts with the last accepted settings.
        /// </summary>
        private SuperElementBaseProperties m_superProps;
        private Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement m_detailElem;
        /// <summary>
        /// Vertices of these polygons are the snap targets for NearPoint; the list is filled in the
        /// constructor, so elements added later are included only after another UpdateContourList
        /// call.
        /// </summary>
        private Poly2List m_contourPolys = new Poly2List();
        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="SuperElementPolyTool"/> class.
        /// </summary>
        /// <param name="doc">The doc.</param>
        /// <param name="foil">The foil.</param>
        /// <param name="undoText">The undo text.</param>
        /// <param name="polyType">Type of the poly.</param>
        public SuperElementPolyTool(Document doc, BFoil foil, String undoText,
            ToolPolygon.PolyType polyType) :
            base(doc, foil, undoText, null, ExclusiveMode.Always, polyType)
        {
            this.restrictToWorkingPlane = false;

            // Properties registered for SuperElementPoly under key 0 are reused; a new solid-color
            // set is created only when none is registered.
            m_fillProps = (Filled2DProperties)Application.BaseProps.FindBaseProperties(typeof(SuperElementPoly), 0, typeof(Filled2DProperties));
            if (m_fillProps == null)
            {
                m_fillProps = new Filled2DProperties(typeof(SuperElementPoly), 0, Filled2DType.SolidColor);
            }
            m_superProps = (SuperElementBaseProperties)Application.BaseProps.FindBaseProperties(typeof(SuperElementPoly), 0, typeof(SuperElementBaseProperties));
            if (m_superProps == null)
            {
                m_superProps = new SuperElementBaseProperties(typeof(SuperElementPoly), 0);
            }

            // In a 2D view that prefers view-specific elements, the detail comes from the current
            // view's foil, otherwise from the tool's foil; m_detailElem is used without a null
            // check, so a detail element must exist.
            bool prefersViewSpecific = false;
			ViewMan2D vm = startViewMap.ViewMan as ViewMan2D;
            if (vm != null)
            {
                prefersViewSpecific = vm.PrefersViewSpecific;
            }
            if (prefersViewSpecific == true)
            {
                m_detailElem = PsiDetailElement.Find(currentViewMap.ViewFoil);
            }
            else
            {
                m_detailElem = PsiDetailElement.Find(foil);
            }
            // The detail's mode decides whether elements drawn with this tool are modules.
            m_superProps.IsModule = m_detailElem.PsiProps.Modus == ePsiThermModus.psiTherm_Module;

            // Contours must be collected before any point can be snapped.
            UpdateContourList();
            CreateDefaultCursor(false);
        }

        /// <summary>
        /// Gets the properties (required for the properties dialog).
        /// </summary>
        public override BasePropertiesCollList Properties
        {
            get
            {
                // Both property sets are offered to the properties dialog, fill first; the index
                // returned by Add is not used.
                BasePropertiesCollList propList = new BasePropertiesCollList();
                propList.Add(m_fillProps);
                int ixPropProps = propList.Add(m_superProps);
                return propList;
            }
        }

        public override Tool.Result OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e,
		    IViewMapGeo viewMap)
	    {
            // Process the key anytime (finish adding the element)
		    Tool.Result result = base.OnKeyDown(sender, e, viewMap);

            // Finished from the base means the polygon is complete; returning Ok instead keeps the
            // tool running, and Finished is passed on only when the dialog was cancelled.
            if (result == Tool.Result.Finished)
		    {
                if (TransferShape() == false)
                {
                    return Tool.Result.Finished;
                }

                TransferForSuperElement();
                // Clearing the points starts a fresh polygon for the next element.
                Poly.Points.Clear();

			    return Tool.Result.Ok;
            }

		    return result;

	    }

        public override Tool.Result Finish(bool aborted)
        {
		    // Same completion path as OnKeyDown, applied to the result of the base Finish.
		    Tool.Result result = base.Finish(aborted);

		    if (result == Tool.Result.Finished)
		    {
                if (TransferShape() == false)
                {
                    return Tool.Result.Finished;
                }

                TransferForSuperElement();
                Poly.Points.Clear();

                result = Tool.Result.Ok;

		    }

		    return result;
        }

        /// <summary>
        /// Transfer point.
        /// The point is moved onto the nearest vertex of the element contours.
        /// </summary>
        /// <param name="point"></param>
        /// <returns></returns>
		protected override Tool.Result TransferPoint(CyMath.Vector3 point)
		{
            // The point is moved in place onto the nearest contour vertex closer than half the
            // snap radius, and z is left unchanged. Example: if the snap radius maps to 10 view
            // units, a vertex 4 units away is taken and one 6 units away is not.
            Vector2 v = SuperElementPolyTool.NearPoint(base.startViewMap, m_detailElem, m_contourPolys, point);
            if (v != null)
            {
                point.x = v.x;
                point.y = v.y;
            }


            // Process the point anytime (finish maybe adding the element)
		    Tool.Result result = base.TransferPoint(point);

		    // Same completion path as OnKeyDown and Finish.
		    if (result == Tool.Result.Finished)
		    {
                if (TransferShape() == false)
                {
                    return Tool.Result.Finished;
                }

                TransferForSuperElement();
                Poly.Points.Clear();
                result = Tool.Result.Ok;

		    }

		    return result;
		}

        private bool TransferShape()
        {
            // Window and hole flags are reset, so each polygon from this tool starts as a plain
            // super element.
            m_superProps.IsWindow4108 = false;
            m_superProps.IsHole = false;
            // This element exists only to show the dialog; its bound polygon list is replaced by
            // the element's own outline, and only the accepted properties are kept.
            SuperElementPoly supElem = new SuperElementPoly(document, true, Poly, m_fillProps, m_superProps);
            // Eine leere Liste
            supElem.BoundPolys.Clear();
            // Fuege die Element-Umriss-Polygon hinzu
            int ixEigen = supElem.BoundPolys.Add(new Poly2Ex(new Poly2(supElem.Polygon)));

            // OK copies the edited values into m_superProps for TransferForSuperElement; any other
            // result returns false, and the caller then ends with Finished.
            if (supElem.ShowDialog() == DialogResult.OK)
            {
                m_superProps.CopyValuesFrom(supElem.SuperProps);
            }
            else
            {
                return false;
            }
            return true;

        }

        /// <summary>
        /// Collects the contours of all elements of the detail.
        /// </summary>
        internal void UpdateContourList()
        {
            // Only the direct objects of the detail's foil, cast to BGroup, are scanned.
            CollectContours(m_contourPolys, ((BGroup)m_detailElem.Foil).BaseObjectList);
        }

        /// <summary>
        /// Compares every vertex of every contour with pt in x and y, accepting only vertices
        /// closer than half the snap radius. The radius is converted from device pixels by mapping
        /// the device points (0,0) and (SnapRadius,0) and measuring their distance. Returns the
        /// contour's own vertex, or null when nothing is near, when psiElem is null, or when
        /// anything throws, for instance when viewMap is not a ViewMap2D.
        /// </summary>
        internal static Vector2 NearPoint(IViewMap viewMap, PsiDetailElement psiElem,
            Poly2List poly2List, Vector3 pt)
        {
            try
            {
                ViewMan viewMan = viewMap.ViewMan;
                ViewMap2D viewMap2D = viewMap as ViewMap2D;

                Vector2 nullVector = viewMap2D.DCtoViewManC(new Point(0, 0));

                double maxDelta = viewMap2D.DCtoViewManC(new Point(Application.Settings.Snap.SnapRadius, 0)).GetDistanceTo(nullVector);
                maxDelta *= 0.5;

                Vector2 nearPt = new Vector2(pt);
                double minDist = Double.MaxValue;

                Vector2 result = null;
                if (psiElem != null)
                {
                    foreach (Poly2 poly2 in poly2List)
                    {
                        foreach (Vector2 vertex in poly2.Points)
                        {
                            double dist = nearPt.GetDistanceTo(vertex);
                            if (dist < maxDelta)
                            {
                                // The strict comparison keeps the first vertex found when two are
                                // equally near.
                                if (dist < minDist)
                                {
                                    minDist = dist;
                                    result = vertex;
                                }
                            }
                        }
                    }
                }
                return result;
            }
            catch
            {
                return null;
            }

        }

        /// <summary>
        /// Fills the poly2 list with the contours of the super elements in the object list.
        /// </summary>
        /// <param name="poly2List">The poly2 list.</param>
        /// <param name="baseObjectCollList">The object list.</param>
        internal static void CollectContours(Poly2List poly2List, BaseObjectCollList baseObjectCollList)
        {
            // The list is cleared first, so repeated calls replace the contents instead of
            // appending. Polygon super elements add their polygon, rectangle super elements add
            // their 2D poly, and other objects are skipped; an exception leaves the list partly
            // filled.
            try
            {
                poly2List.Clear();
                foreach (BaseObject elem in baseObjectCollList)
                {
                    SuperElementPoly supElem = elem as SuperElementPoly;
                    if (supElem != null)
                    {
                        // superelems can have many contours: hole, window, boundary
                        // therefore get the correct contour
                        poly2List.Add(new Poly2(supElem.Polygon));
                    }
                    else
                    {
                        SuperElementRect rectElem = elem as SuperElementRect;
                        if (rectElem != null)
                        {
                            poly2List.Add(rectElem.GetPoly2D());
                        }
                    }
                }
            }
            catch
            {
                // if return a value throws an exception the situation must be strange,
                // please ignore
            }
        }

        /// <summary>
        /// Modifies cursor on replace
        /// </summary>
        /// <param name="viewMap">The view map.</param>
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            try
            {
                // The preview point is snapped to the same vertex that TransferPoint would use, so
                // what is shown matches what is placed; any error is ignored and the base still
                // runs.
                if (CurrentPoint != null)
                {
                    Vector2 v = SuperElementPolyTool.NearPoint(base.startViewMap, m_detailElem, m_contourPolys, CurrentPoint);
                    if (v != null)
                    {
                        CurrentPoint.x = v.x;
                        CurrentPoint.y = v.y;
                    }
                }
            }
            catch
            {
                // ignore this error
            }
            // Runs after snapping so the base works with the adjusted point.
            base.ModifyCursorOnReplace(viewMap);
        }

        private void TransferForSuperElement()
        {
            try
            {
                bool prefersViewSpecific = false;
                ViewMan2D vm = startViewMap.ViewMan as ViewMan2D;
                if (vm != null)
                {
                    prefersViewSpecific = vm.PrefersViewSpecific;
                }

                // An open polygon with more than two points whose first and last points nearly
                // coincide is treated as closed. Example: (0,0),(5,0),(5,5),(0,0) gives Closed =
                // true.
                if (Poly.Closed == false)
                {
                    if (Poly.Points.Count > 2)
                    {
                        if (Poly.Points[0].NearEqual(Poly.Points[Poly.PointCount - 1]) == true)
                        {
                            Poly.Closed = true;
                        }
                    }
                }

                try
                {
                    // The new element's fill follows the chosen material's fill style; if this
                    // fails, the previous fill is kept.
                    m_fillProps.FillProps.CopyValuesFrom(m_superProps.Material.FillStyle);
                }
                catch
                {
                    // ignore styling error
                }

                // Here the view preference decides whether the element is view specific, unlike
                // TransferShape, which always passes true.
                SuperElementPoly supElem = new SuperElementPoly(document, 
                    prefersViewSpecific, Poly, m_fillProps, m_superProps);

                // Before insertion the parent detail comes from the current view's foil for
                // view-specific elements, otherwise from the element's own foil.
                if (supElem.IsViewSpecific == true)
                {
                    supElem.ParentObj = PsiDetailElement.Find(currentViewMap.ViewFoil);
                }
                else
                {
                    supElem.ParentObj = PsiDetailElement.Find(supElem.Foil);
                }
                supElem.ParentObj.AddReferenceToSuperelement(supElem);

                if (vm != null)
                {
                    vm.ViewVisibilities.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
                }

                // if this is view specific element, do undo correctly
                if (supElem.IsViewSpecific == true)
                {
                    document.InsertExclusively(supElem, startViewMap, undoText);
                }
                else
                {
                    // Other elements go onto the tool's foil.
                    document.Insert(supElem, foil, undoText);
                }

                // After insertion the parent is looked up again from the element's foil and the
                // reference is added again; that detail's boundary contour is then recalculated
                // for the start view.
                supElem.ParentObj = PsiDetailElement.Find(supElem.Foil);
                supElem.ParentObj.AddReferenceToSuperelement(supElem);

                supElem.ParentObj.CalcBoundContour(startViewMap.View);
            }
            catch (Exception ex)
            {
                // Failures are only logged; the caller still clears the points and returns Ok.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }
    }
}
