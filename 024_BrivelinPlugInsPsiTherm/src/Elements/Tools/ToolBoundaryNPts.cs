/*
 * Lets the user draw boundary elements of a PsiTherm detail as a polyline with a maximum point
 * count. The constructor fetches or creates fill and boundary properties for the given boundary
 * type. When the base polygon tool finishes, or when the point count reaches the maximum,
 * TransferShape runs the properties dialog. TransferForBoundary then moves every segment onto a
 * snap line of the detail and inserts the element, and the polygon is cleared for the next
 * boundary. Cancelling the dialog returns Finished and inserts nothing.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    public class ToolBoundaryNPts : Brivelin.CyCore.Tools.ToolPolygon
    {
        private BoundaryType m_bounType;
        /// <summary>
        /// Point count at which TransferPoint ends the boundary without waiting for the base tool.
        /// </summary>
        private int m_cntMaxPts;

        private Filled2DProperties m_fillProps;
        private BoundaryPropertries m_boundProps;

        public ToolBoundaryNPts(Document doc, BFoil foil, String undoText,
            ToolPolygon.PolyType polyType, BoundaryType bounType, int cntMaxPts) :
            base(doc, foil, undoText, null, ExclusiveMode.Always, polyType)
        {
            this.restrictToWorkingPlane = false;

            m_bounType = bounType;
            m_cntMaxPts = cntMaxPts;

            // The boundary type, as an integer, keys the property lookup, so each type keeps its
            // own fill and boundary properties.
            int boundType = (int)bounType;
            m_fillProps = (Filled2DProperties)Application.BaseProps.FindBaseProperties(
                typeof(BoundaryElement), boundType, typeof(Filled2DProperties));
            if (m_fillProps == null)
            {
                m_fillProps = new Filled2DProperties(typeof(BoundaryElement), (int)bounType, Filled2DType.SolidColor);
            }
            m_boundProps = (BoundaryPropertries)Application.BaseProps.FindBaseProperties(
                typeof(BoundaryElement), boundType, typeof(BoundaryPropertries));
            if (m_boundProps == null)
            {
                m_boundProps = new BoundaryPropertries(typeof(BoundaryElement), boundType, bounType);
            }

            CreateDefaultCursor(false);
        }

        public override BasePropertiesCollList  Properties
        {
 	        get 
            {
                BasePropertiesCollList propList = new BasePropertiesCollList();
                propList.Add(m_fillProps);
                int ixPropProps = propList.Add(m_boundProps);
                return propList;
            }
        }

        public override Tool.Result OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e,
		    IViewMapGeo viewMap)
	    {
            // Process the key anytime (finish adding the element)
		    Tool.Result result = base.OnKeyDown(sender, e, viewMap);

            // Ok keeps the tool active for the next boundary; Finished is returned only after a
            // cancelled dialog.
            if (result == Tool.Result.Finished)
		    {
                if (TransferShape() == false)
                {
                    return Tool.Result.Finished;
                }
    			
                TransferForBoundary();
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
			
                TransferForBoundary();
                Poly.Points.Clear();

                result = Tool.Result.Ok;

		    }
    			
		    return result;
        }

        protected override Tool.Result TransferPoint(CyMath.Vector3 point)
        {
            Tool.Result result = base.TransferPoint(point);

            // Once base.Count reaches m_cntMaxPts, the boundary is completed. Example: with
            // m_cntMaxPts = 2, a two-point boundary is finished as soon as base.Count reaches 2.
            if (result == Tool.Result.Finished || base.Count >= m_cntMaxPts)
            {
			    if (TransferShape() == false)
			    {
				    return Tool.Result.Finished;
			    }

                TransferForBoundary();
                Poly.Points.Clear();
                result = Tool.Result.Ok;

            }
		
            return result;
        }

        public override void SetCurrentPoint(CyMath.Vector3 newPos, bool doSnapping)
        {
            base.SetCurrentPoint(newPos, doSnapping);
        }

        protected override void CustomizeSnapInfo()
        {
            base.CustomizeSnapInfo();
        }

        /// <summary>
        /// The dialog runs on a temporary element; OK stores the edited values in m_boundProps, and
        /// any other result returns false.
        /// </summary>
        private bool TransferShape()
        {
            BoundaryElement boundElem = 
                new BoundaryElement(document, true, Poly, m_fillProps, m_boundProps);

            if (boundElem.ShowDialog() == DialogResult.OK)
            {
                m_boundProps.CopyValuesFrom(boundElem.BoundProps);
            }
            else
            {
                return false;
            }
            return true;
        }

        private void TransferForBoundary()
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
                // coincide is treated as closed.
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
			
                // The detail comes from the start view's foil; its boundary contour is calculated
                // first when it is missing or its area is below 1e-05.
                PsiDetailElement detailParentObj = PsiDetailElement.Find(startViewMap.ViewFoil);
			    if (detailParentObj.BoundContur == null ||
				    Math.Abs(detailParentObj.BoundContur.Area) < 1e-05)	
			    {
				    detailParentObj.CalcBoundContour(null);
			    }
                // If boundary drawing is off, it is switched on, the point list is reset and the
                // detail drawing is refreshed.
                if (detailParentObj.PsiProps.DrawBoundary == false)
                {
                    detailParentObj.PsiProps.DrawBoundary = true;
                    PsiTherm.OnResetPointList();
                    PsiDetailElement.UpdateDrawing(startViewMap.View, detailParentObj.PsiProps);
                }
    			
			    // The first segment needs a snap line; if none is found while the contour area is
			    // above 1e-06, a message is shown and nothing is inserted. Poly needs at least two
			    // points here.
			    Vector2 v1 = new Vector2(Poly.Points[0]);
			    Vector2 v2 = new Vector2(Poly.Points[1]);
			    Line2 line = PsiDetailElement.FindSnapLine(detailParentObj, v1, v2);
			    if (line == null)
			    {
				    if (Math.Abs(detailParentObj.BoundContur.Area)  > 1e-06)
				    {
					    DialogResult res = MessageBox.Show(ResourceHelper.GetString("message.0143"));
					    return;
				    }	
			    }
    			
                // Both ends of each segment are projected perpendicularly onto that segment's snap
                // line, changing Poly in place; an inner point is projected twice, and the later
                // segment wins. Example: (0,0.1),(10,0.2) with the snap line y=0 become
                // (0,0),(10,0). A missing line throws, which shows a message and stops.
                for (int idx = 1; idx < Poly.Points.Count; idx++)
                {
                    try
                    {
                        int idxPoint1 = idx - 1;

                        v1 = new Vector2(Poly.Points[idxPoint1]);
                        v2 = new Vector2(Poly.Points[idx]);

                        line = PsiDetailElement.FindSnapLine(detailParentObj, v1, v2);
					
                        Vector2 corrV1 = line.PerpendicularPoint(v1);
                        Vector2 corrV2 = line.PerpendicularPoint(v2);

                        double delta1 = v1.GetDistanceTo(corrV1);
                        double delta2 = v2.GetDistanceTo(corrV2);

                        Poly.Points[idxPoint1].CopyValuesFrom(new Vector3(corrV1));
                        Poly.Points[idx].CopyValuesFrom(new Vector3(corrV2));
                    }
                    catch
                    {
                        MessageBox.Show(ResourceHelper.GetString("message.0189")); 
                        return;
                    }
                }

                // After the loop, v1, v2 and line describe the last segment.
                PsiDetailElement.SetDuplicationElementDirection(v1, v2, Poly, line);

                // Here the view preference decides whether the element is view specific, unlike
                // the dialog element built in TransferShape.
                BoundaryElement boundElem = new BoundaryElement(document, prefersViewSpecific, Poly, m_fillProps, m_boundProps);

                boundElem.ParentObj = detailParentObj;
                boundElem.ParentObj.AddReferenceToSuperelement(boundElem);

                if (vm != null)
                {
                    vm.ViewVisibilities.SetBaseObjectTypeVisible(typeof(BoundaryElement));
                }

			    // View-specific boundaries are inserted into the start view only; others go onto
			    // the tool's foil.
			    if (boundElem.IsViewSpecific == true)
                {
                    document.InsertExclusively(boundElem, startViewMap, undoText);
			    }
                else
                {
				    document.Insert(boundElem, foil, undoText);
			    }

                // The point list is reset again after insertion.
                PsiTherm.OnResetPointList();

		    }
		    catch (Exception except)
		    {
			    // Failures are only logged; the caller still clears the points and returns Ok.
			    Logging.Log(this, except.StackTrace, LoggingType.Error);
		    }
        }
    }
}
