/*
 * Places a boundary legend with a one-point tool. The constructor copies the registered default
 * legend properties, or creates new ones, and sets the legend height from the number of heat-flow
 * values on the detail's boundary elements. It then builds a preview element, which supplies
 * toggle offsets and the box outline that UpdateCursor draws as the cursor. When the base
 * TransferPoint returns CancelTool, ProcessDoubleClick inserts a legend on the start view's foil,
 * unless that foil already has a legend or has no PsiDetail element.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend
{
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;

    using Infragistics.Win.UltraWinTabControl;

    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Tools;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CyAEC.Materials;

    using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
    using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
    using Brivelin.CyCore.Graphics2D;

    using CyGUI.Base;
    using PlugIns.PsiTherm.Elements.BoundaryLegend;
    using Brivelin.PrilaZo;
    using Brivelin.CyCore.Cursors;
    using ResourceHelper = Brivelin.PlugIns.PsiTherm.ResourceHelper;
    using Application = Brivelin.CyCore.Application;

    /// <summary>
    /// Component to create boundary legends
    /// </summary>
    public class ToolBoundaryLegend : ToolOnePoint
    {
        /// <summary>
        /// The tool's own copy of the legend properties, so setting the height does not change the
        /// registered defaults; each placed legend gets a further clone of it.
        /// </summary>
        private BoundaryLegendProperties L;

        /// <summary>
        /// Outline of the preview legend, built once in the constructor and redrawn by UpdateCursor
        /// as the cursor polyline.
        /// </summary>
        private Poly3 boxPoly;

        #region constructors and initialization

        /// <summary>
        /// Creates the specified tool
        /// </summary>
        /// <param name="psiDetailElem">PsiDetail</param>
        /// <param name="doc">the owner document</param>
        /// <param name="foil">the foil to insert the boundary legend</param>
        /// <param name="undoText">the text in the undo list</param>
        /// <param name="exclusiveMode">should the tool be activated exclusively?</param>
        public ToolBoundaryLegend(
            PsiDetailElement psiDetailElem,
                Document doc, 
                BFoil foil, 
                string undoText,
                Tool.ExclusiveMode exclusiveMode)
                : base(doc, foil, undoText, null, exclusiveMode)
        {
            // Looks up the default properties registered for BoundaryLegendElement under sub-type
            // 0.
            L = Application.BaseProps.FindBaseProperties(typeof(BoundaryLegendElement), 0, typeof(BoundaryLegendProperties)) as BoundaryLegendProperties;

            if (L == null)
            {
                L = new BoundaryLegendProperties(typeof(BoundaryLegendProperties), 0);
            }
            else
            {
                // Cloned so that the Height set below stays out of the shared defaults.
                L = L.Clone() as BoundaryLegendProperties;
            }
            int numLines = 0;
            if (psiDetailElem != null)
            {
                // If counting fails, the error is logged and numLines stays 0, so the legend is
                // sized to its column header alone.
                try
                {
                    numLines = CalcBoundaryLegendLineCount(psiDetailElem);
                }
                catch (System.Exception ex)
                {
                    Logging.Log(this, ex.StackTrace, LoggingType.Error);
                }
            }
            if (numLines > 0)
            {
                // Uses numLines text rows plus numLines-1 gaps of 0.2 text size each; for example,
                // TextSize 2.5 and 3 lines give 7.5 + 1.0 = 8.5, and the header size is added on
                // top.
                double DY = (double)(L.TextSize * numLines) + (double)(L.TextSize * 0.2 * (numLines - 1));
                L.Height = DY + L.ColumnHeaderSize;
            }
            else
            {
                L.Height = L.ColumnHeaderSize;
            }

            // A preview element that is never inserted into the document; it exists only to supply
            // toggle offsets and the box outline.
            var so = new BoundaryLegendElement(doc, L);
            IToggleOffsetProvider offsetProvider = so as IToggleOffsetProvider;
            if (offsetProvider != null)
            {
                // Adds the legend's toggle offsets to the tool's toggleOffsets, which the base
                // tool uses to shift the picked point.
                bool ret = offsetProvider.AddToggleOffsets(toggleOffsets, Modifications.Perhaps);
            }

            boxPoly = so.GetBoxPoly3();
            // Closed so that the cursor also draws the edge back to the first corner.
            boxPoly.Closed = true;
        }
        #endregion constructors and initialization

        /// <summary>
        /// Updates the cursor (after display update)
        /// </summary>
        protected virtual void UpdateCursor()
        {
            // Only a CursorStandard cursor is given the outline; any other cursor is left as it
            // is.
            CursorStandard cs = cursor as CursorStandard;

            if (cs != null)
            {
                cs.TypeOfCursor = CursorStandard.CursorType.polyLineToCursor;
                // Cleared first so that repeated updates do not pile up outlines.
                cs.Lines3DClear();
                cs.Lines3DAddPoly(boxPoly);
            }
        }

        /// <summary>
        /// Modifies the cursor when it is replaced in a view map
        /// </summary>
        /// <param name="viewMap">the new view map</param>
        public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
        {
            base.ModifyCursorOnReplace(viewMap);
            // Outlines only the view map the tool is currently working in; the base update has
            // already run for any other map.
            if (viewMap != currentViewMap)
            {
                return;
            }

            UpdateCursor();


        }

        public override void ToggleInputMode()
        {
            base.ToggleInputMode();
        }


        /// <summary>
        /// Transfers the final point
        /// </summary>
        /// <param name="point">the new point</param>
        private void ProcessDoubleClick(Vector3 point)
        {
            try
            {
                bool createNewView = false;
                // If a 2D view manager prefers view-specific objects, the legend is inserted
                // exclusively into the start view map rather than onto the foil.
                ViewMan2D vm2D = startViewMap.ViewMan as ViewMan2D;
                if (vm2D != null)
                {
                    createNewView = vm2D.PrefersViewSpecific;
                }

                BFoil tvf = startViewMap.ViewFoil;

                // Allows one legend per foil: if one already exists, a message is shown and
                // nothing is inserted.
                BoundaryLegendElement boundaryLegend = BoundaryLegendElement.Find(tvf);
                if (boundaryLegend != null)
                {
                    var erg = MessageBox.Show(ResourceHelper.GetString(ResourcesPsiTherm.IDS_CLEAR_AREA_BEFORE_CALCULATION), boundaryLegend.GetTypeName(TypeNameCase.Element));
                    return;
                }

                // A legend needs a PsiDetail element on the foil to act as its parent; without
                // one, the method returns silently.
                PsiDetailElement psiDet = PsiDetailElement.Find(tvf);
                if (psiDet == null)
                {
                    return;
                }
                if (!psiDet.PsiProps.DrawBoundaryLegend)
                {
                    psiDet.PsiProps.DrawBoundaryLegend = true;
                }
                // The legend is placed at the picked point moved by the current toggle offset.
                Vector3 newPoint = point + ToggleOffset;

                BoundaryLegendElement boundaryLegend2 = new BoundaryLegendElement(
                    document,
                    L.Clone() as BoundaryLegendProperties
                );

                boundaryLegend2.Transformation.Matrix.InitTranslated(newPoint.x, newPoint.y, newPoint.z);
                // Sets the detail as the legend's parent and registers the legend with the detail,
                // linking them in both directions.
                boundaryLegend2.ParentObj = psiDet;
                boundaryLegend2.ParentObj.AddReferenceToSuperelement(boundaryLegend2);
                if (vm2D != null)
                {
                    // Makes the legend type visible in the 2D view so that the new legend is not
                    // hidden.
                    vm2D.ViewVisibilities.SetBaseObjectTypeVisible(typeof(BoundaryLegendElement));
                }

                if (createNewView)
                {
                    document.InsertExclusively(boundaryLegend2, startViewMap, undoText);
                }
                else
                {
                    document.Insert(boundaryLegend2, foil, undoText);
                }

                // Refreshes open workbenches so they show the new legend.
                PsiTherm.UpdateOpenWorkbenches();
            }
            catch (System.Exception ex)
            {
                // Any failure while placing is logged with its stack trace and also shown to the
                // user.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                MessageBox.Show(ex.Message);
            }
        }
        protected override Tool.Result TransferPoint(Vector3 point)
        {
            Tool.Result tr = base.TransferPoint(point);
            // CancelTool from the base is treated as the final input: placement runs and Ok is
            // returned, even when placement stopped early.
            if (tr == Tool.Result.CancelTool)
            {
                ProcessDoubleClick(point);
                return Tool.Result.Ok;
            }
            return tr;
        }

        /// <summary>
        /// Ermittelt die Anzahl der Legendenzeilen aus den Wärmeströmen der Grenzen
        /// </summary>
        /// <param name="psiDetailElem">ausgehendes Element</param>
        /// <returns>Anzahl der Zeilen</returns>
        private static int CalcBoundaryLegendLineCount(PsiDetailElement psiDetailElem)
        {
            // One legend line per heat-flow value; for example, boundaries with 2 and 1 values
            // give 3, and a null array adds nothing.
            List<BoundaryElement> LL = FindBoundaryElements(psiDetailElem);
            int num = 0;
            foreach (var item in LL)
            {
                double[] heatFlows = item.GetHeatFlows();
                if (heatFlows != null)
                {
                    num += heatFlows.Length;
                }
            }

            return num;
        }

        /// <summary>
        /// Ermittelt die im Element "SuperElement" vorliegenden Grenzen
        /// </summary>
        /// <param name="psiDet">PsiDetail-Element welches im Model aktiv ist</param>
        /// <returns>Liste der gesetzten Grenzen</returns>
        public static List<BoundaryElement> FindBoundaryElements(PsiDetailElement psiDet)
        {
            var res = new List<BoundaryElement>();
            BaseObjectCollList GrenzenCol = new BaseObjectCollList();
            BaseObjectCollList GrenzElemente = new BaseObjectCollList();

            // Splits the foil's objects into two lists; only the second is used, and the foreach
            // casts each item to BoundaryElement, so any other type there throws
            // InvalidCastException.
            PsiDetailElement.SplitObjects(psiDet.Foil.BaseObjectList, GrenzenCol, GrenzElemente);

            foreach (BoundaryElement Gl in GrenzElemente)
                res.Add(Gl);

            return res;
        }
        /// <summary>
        /// Checks existance of a boundary element in a list
        /// </summary>
        /// <param name="L">list</param>
        /// <param name="M">boundary element to be checked</param>
        /// <returns>true if the item is in the list</returns>
        private static bool FindInList(List<BoundaryElement> L, BoundaryElement M)
        {
            bool ini = false;
            foreach (var l in L)
            {
                // An element counts as found if it is the same reference or has an equal
                // ObjectGuid; an empty list gives false.
                if (l == M ||
                    l.ObjectGuid.Equals(M.ObjectGuid))
                {
                    ini = true;
                    break;
                }
            }
            return ini;
        }
    }
}
