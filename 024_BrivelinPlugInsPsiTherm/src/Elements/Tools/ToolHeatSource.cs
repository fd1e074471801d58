/*
 * Places one heat-source element per pick in the 2D view where the tool started. The constructor
 * loads the heat-source and shape property sets; for each one missing, it logs an error and uses a
 * default. It then sets up a cross-section cursor and computes the toggle offsets from a temporary
 * element. On a pick in the start view, TransferPoint shows the property dialog and copies the
 * accepted values into the shared property sets. FinishTool then inserts a HeatSourceElement at
 * the picked point plus the toggle offset, under a detail parent. The ToggleOffset getter
 * recomputes the offsets after the shape type changes.
 */
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using System.Windows.Forms;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools {
    /// <summary>
    /// Tool for inserting heat source
    /// </summary>
    public class ToolHeatSource : Tool, IToolCrossSection {

        /// <summary>
        /// Heat-source values shared by every element the tool builds; HandlePropertyDialog copies
        /// the values accepted in the dialog into this same instance.
        /// </summary>
        private HeatSourceProperties heatSourceProps = null;
        private Shape2DProperties shapeProps = null;
        /// <summary>
        /// Shape type the current toggleOffsets belong to; it is read by the ToggleOffset getter.
        /// </summary>
        private Shape2DProperties.eShapeType toogleShapeType;
        
        public ToolHeatSource(Document doc, BFoil foil, string undoText) :
            base(doc, foil, undoText, null, Tool.ExclusiveMode.Standard) {

            // Both lookups use element type HeatSourceElement and index 0; each one that is
            // missing logs its own error before a default is created.
            heatSourceProps = Application.BaseProps.FindBaseProperties(typeof(HeatSourceElement), 0, typeof(HeatSourceProperties)) as HeatSourceProperties;
            if (heatSourceProps == null) {
                Logging.Log(this, ResourceHelper.GetString("Tools.Tool.HeatSrc.Started.title"), ResourceHelper.GetString("Tools.Tool.HeatSrc.Started.msg"), LoggingType.Error);
                heatSourceProps = new HeatSourceProperties(typeof(HeatSourceElement), 0);
            }
            //load shape base properties
            shapeProps = Application.BaseProps.FindBaseProperties(typeof(HeatSourceElement), 0, typeof(Shape2DProperties)) as Shape2DProperties;
            if (shapeProps == null) {
                Logging.Log(this, ResourceHelper.GetString("Tools.Tool.Cursor.Started.title"), ResourceHelper.GetString("Tools.Tool.Cursor.Started.msg"), LoggingType.Error);
                shapeProps = new Shape2DProperties(typeof(HeatSourceElement), 0);
            }

            // Picked points are not restricted to the working plane.
            restrictToWorkingPlane = false;
            Tool.EnsureVisibiliy(Application.ActiveView, typeof(HeatSourceElement));
            CreatePentagonCursor();
            // This must run after both property sets exist, because it builds a temporary element
            // from them.
            this.ToggleOffsets(doc);
        }

        /// <summary>
        /// Returns the cross section poly
        /// </summary>
        /// <returns></returns>
        public Poly3 GetCrossSectionPoly() {
            // The polygon comes from the current shape settings and is not yet moved to any picked
            // point.
            return shapeProps.GetShapePoly();
        }

        private void CreatePentagonCursor() {
            // The cursor gets this tool both in its constructor and through the base Cursor.Tool
            // property.
            cursor = new CursorCrossSection(this, CursorStandard.CursorType.Select);
            ((Brivelin.CyCore.Cursors.Cursor)cursor).Tool = this;
        }

        /// <summary>
        /// Finishs tooling, insert superelement
        /// </summary>
        private void FinishTool() {
            UpdateAllViews(ViewUpdateReason.Insert);
            ViewMan2D viewMan = startViewMap.ViewMan as ViewMan2D;
            // The tool only inserts when it was started in a 2D view; otherwise FinishTool returns
            // silently.
            if (viewMan == null) {
                return;
            }
            bool viewSpecific = viewMan.PrefersViewSpecific;
            //Creating polygon
            Poly3 shape = shapeProps.GetShapePoly();
            // The polygon is moved to the picked point plus the toggled offset shown by the cursor.
            shape.Translate(CurrentPoint + ToggleOffset);
            Filled2DProperties graphicProps = new Filled2DProperties(typeof(HeatSourceElement), 0);
            // A fresh default set of graphic properties is created for each element, while the
            // heat-source and shape properties are the tool's shared instances.
            HeatSourceElement superElement = new HeatSourceElement(document, true, shape,graphicProps,heatSourceProps,shapeProps);
            
            PsiDetailElement parent = PsiDetailElement.Find(startViewMap.ViewFoil.BaseObjectList);
            viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(HeatSourceElement));
            // The detail parent comes from the current view's foil for view-specific elements and
            // from the element's foil otherwise; it is given a reference to the element before
            // insertion.
            if (superElement.IsViewSpecific)
                superElement.ParentObj = PsiDetailElement.Find(currentViewMap.ViewFoil);
            else
                superElement.ParentObj = PsiDetailElement.Find(superElement.Foil);
            superElement.ParentObj.AddReferenceToSuperelement(superElement);
            //insert the element into the document
            if (superElement.IsViewSpecific)
                document.InsertExclusively(superElement, startViewMap, undoText);
            else
                document.Insert(superElement, foil, undoText);
        }

        /// <summary>
        /// Transfers a point from the current viewmap, wich is only alowed
        /// to be a viewmap2D, into the standart viewmap wich is always a
        /// viewmap3D
        /// </summary>
        /// <param name="point"></param>
        /// <returns></returns>
        protected override Result TransferPoint(Vector3 point) {
            // Picks from a view other than the start view, or from a 3D view, are ignored and the
            // tool keeps running.
            if (CurrentViewMap != StartViewMap || CurrentViewMap is ViewMap3D) {
                return Result.Continued;
            }
            Result result = base.TransferPoint(point);
            if (CurrentViewMap is ViewMap2D) {
                // On a cancelled dialog the method returns CleanedUp instead of inserting.
                if (!HandlePropertyDialog()) {
                    return Result.CleanedUp;
                }
                FinishTool();
            }
            return Result.Continued;
        }

        /// <summary>
        /// Shows the dialog on a temporary heat-source element and, on OK, copies its shape and
        /// heat-source values into the tool's instances; returns false on cancel or when the start
        /// view is not 2D.
        /// </summary>
        private bool HandlePropertyDialog() {
            if (!(startViewMap.ViewMan is ViewMan2D)) {
                return false;
            }
            //Create helper heat element
            Poly3 shape = shapeProps.GetShapePoly();
            Filled2DProperties largeElementProps = new Filled2DProperties(typeof(HeatSourceElement), 0);
            // This temporary element is never inserted into the document.
            HeatSourceElement largeElement = new HeatSourceElement(document, true, shape, largeElementProps, heatSourceProps, shapeProps);
            PsiDetailElement oldParentObj = PsiDetailElement.Find(startViewMap.ViewFoil.BaseObjectList);
            if (largeElement.ShowDialog() == DialogResult.OK) {
                shapeProps.CopyValuesFrom(largeElement.Shape2DProps);
                heatSourceProps.CopyValuesFrom(largeElement.HeatSourceProps);
                return true;
            } else {
                return false;
            }
        }

        public override void SetStatusbarText() {
            Application.StatusbarText = ResourceHelper.GetString("Tools.ToolInsert.Tip4");
        }

        // ugly hack
        private void ToggleOffsets(Document doc) {

            Poly3 shape = shapeProps.GetShapePoly();
            Filled2DProperties graphicProps = new Filled2DProperties(typeof(SuperCrossSecElement), 0);
            HeatSourceElement superElement = new HeatSourceElement(doc, true, shape, graphicProps, heatSourceProps, shapeProps);

            if (superElement != null) {
                if (toggleOffsets != null) {
                    toggleOffsets.Clear();
                }
                // The toggle index is reset with the list, so the first offset of the new shape is
                // the one used.
                toggleIndex = 0;
                // The offsets are filled by a temporary element built from the current shape.
                bool retVal = superElement.AddToggleOffsets(toggleOffsets, (Modifications)28);
            }
            // Recording the type here stops the ToggleOffset getter from rebuilding again until
            // ShapeType changes.
            this.toogleShapeType = shapeProps.ShapeType;
        }

        public override Vector3 ToggleOffset {
            get {
                // Only a change of ShapeType triggers the rebuild, which happens on the first read
                // after the change.
                if (shapeProps.ShapeType != toogleShapeType) {
                    ToggleOffsets(this.Document);
                }
                return base.ToggleOffset;
            }
        }

        #region IToolCrossSection Members
        /// <summary>
        /// Returns the live shapeProps instance shared with the cursor and the dialog.
        /// </summary>
        public Shape2DProperties ShapeProps {
            get {
                return shapeProps;
            }
        }
        #endregion
    }
}
