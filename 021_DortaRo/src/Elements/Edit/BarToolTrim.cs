/*
 * Trims the bars a user selects against planes the user then picks, by chaining two selection
 * tools. Each time a pushed selection tool finishes, OnDataReceived runs and checks which kind
 * returned. A bar selection stores the bars and one cut point per bar, then pushes a plane
 * selection that reuses the bar cursor. A plane selection combines the stored bars, points and
 * planes into TrimCutProperties, cuts, and pushes a fresh bar selection so the user can trim
 * again. The bar stage has to run first, because the plane stage reads the fields it fills.
 */
using System.Collections.Generic;
using System.Diagnostics;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.BarTools;

namespace DortaRo.Elements.Edit
{
    /// <summary>
    /// Tool for Trimming.
    /// </summary>
    public class BarToolTrim : Tool
    {
        /// <summary>
        /// StatusText.
        /// </summary>
        public string statusText = "Select bar, bend plane or flow part to trim";
        /// <summary>
        /// Passed on as the plane selection's SelectionCount; the plane pick is single-selection
        /// only when this equals 1.
        /// </summary>
        int cntTargetPlanes = -1;
        BaseObjectCollList selectedObjects = null;    // bars to trim
        Vector3List cPoints = null;
        List<PlanePN> targetPlanes = null;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="foil"></param>
        /// <param name="undoText"></param>
        /// <param name="cursor"></param>
        /// <param name="exclusiveMode"></param>
        /// <param name="cntTargetPlanes"></param>
        public BarToolTrim(Document doc,
                            BFoil foil,
                            string undoText,
                            Cursor cursor,
                            Tool.ExclusiveMode exclusiveMode,
                            int cntTargetPlanes)
            : base(doc, foil, undoText, cursor, exclusiveMode)
        {
            this.cntTargetPlanes = cntTargetPlanes;
        }

        /// <summary>
        /// Process received data.
        /// </summary>
        /// <param name="result"></param>
        public override void OnDataReceived(Result result)
        {
            base.OnDataReceived(result);
            BarToolSelect select = resultingObject as BarToolSelect;
            if (null != select)
            {
                selectedObjects = select.selectedObj;

                // get cut points
                cPoints = new Vector3List();
                // Collects one cut point per selected bar, in selection order, from the Tag of the
                // bar's node; a Tag that is not a Vector3 becomes null through the as-cast.
                foreach (BarNcBaseElement b in selectedObjects)
                {
                    Vector3 p = ((NcBaseNode)b.Bough).Tag as Vector3;
                    int index2 = cPoints.Add(p);
                }

                BarTools.Cursor3dSelectBar cs = select.Cursor as BarTools.Cursor3dSelectBar;
                // Reuses the bar selection's cursor and switches it to boxed, box-arrow and plane
                // picking for the plane stage.
                cs.cursorFlags = Cursor3dSelectBarFlags.boxed | Cursor3dSelectBarFlags.boxArrow | Cursor3dSelectBarFlags.plane;
                CadToolSelectPlanes select2 = new CadToolSelectPlanes(Document, Foil,
                    this, undoText, cs);
                select2.statusText = statusText;
                select2.SelectionCount = cntTargetPlanes;
                select2.SingleSelection = (1 == cntTargetPlanes);
                Document.ToolStack.Push(select2, false);
            }
            CadToolSelectPlanes pSelect = resultingObject as CadToolSelectPlanes;
            if (null != pSelect)
            {
                // Both branches can run in one call only if resultingObject is both types, so in
                // practice one stage is handled per call.
                targetPlanes = pSelect.selectedPln;

                TrimCutProperties cProps = new TrimCutProperties(
                    selectedObjects, cPoints, targetPlanes, false, false);

                // The cut uses the bars and points stored by the earlier bar stage together with
                // the planes just picked.
                TrimCutElement.CutObjects(this, cProps);
                // Pushing a new bar selection after the cut restarts the cycle for the next trim.
                BarToolSelect instance = new BarToolSelect(Document, Foil, this, undoText, null, null);
                instance.statusText = statusText;
                Document.ToolStack.Push(instance, true);
            }
        }
    }
}
