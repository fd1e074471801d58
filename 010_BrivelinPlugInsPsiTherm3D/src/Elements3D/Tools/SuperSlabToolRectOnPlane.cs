/*
 * Drives a rectangle tool that inserts SuperSlabElements. The constructor puts the super
 * properties in DefaultProps at index 0 and the slab properties at index 1. Each new slab gets a
 * minimum thickness and its own clone of the slab properties. It is attached to the active PSI
 * detail element before insertion, and receives the super properties after insertion. ResetTool
 * clears the points, the plane and the edge.
 */
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;

using DortaRo.Elements.SlabElements;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.CyAEC.Elements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
    public class SuperSlabToolRectOnPlane : SlabToolBaseRect
    {
        public SuperSlabToolRectOnPlane(Document doc, BFoil foil, string undoText)
            : base(doc, foil, undoText)
        {
            // init slab properties
            SuperElement3DProperties superBarProps = (SuperElement3DProperties)Application.BaseProps.FindBaseProperties(typeof(SuperBarElement),
                 0, typeof(SuperElement3DProperties));
            if (superBarProps == null)
            {
                superBarProps = new SuperElement3DProperties(typeof(SuperBarElement), 0);
            }
            // This must be added first, because OnAfterInsertToDocument reads DefaultProps[0] as
            // the super properties.
            int num = DefaultProps.Add(superBarProps);

            SlabNcBaseProperties slabProps = Application.BaseProps.FindBaseProperties(typeof(SuperSlabElement),
                0, typeof(SuperSlabProperties)) as SlabNcBaseProperties;
            if (slabProps == null)
            {
                slabProps = new SuperSlabProperties(typeof(SuperSlabElement), 0, true);
            }
            // The slab properties go in at index 1 and fall back to new SuperSlabProperties when
            // none are stored.
            int slabNormal = DefaultProps.Add(slabProps);
        }

        protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
        {
            // Any thickness below 1e-4 is raised to 0.01 on the passed properties before cloning.
            // Example: 0 becomes 0.01.
            if (slabProps.Thickness < 1e-4) slabProps.Thickness = 0.01;

            // The outline is mapped into the slab's local frame through the inverse matrix, and
            // the slab gets its own clone of the properties.
            return new SuperSlabElement(Document, slapEleMat, GetLocalPoly2(Matrix34.Invert(slapEleMat)), slabProps.Clone() as SuperSlabProperties);
        }
        protected override void OnBeforeInsertToDocument(CyAEC.Elements.AECElement aec)
        {
            // add to detail element
            PsiDetail3DElement detail3D = PsiTherm3D.GetActivePsiDetail3DElement();
            if (detail3D != null)
            {
                int index = detail3D.AddChildElement(aec, false);
            }
        }
        protected override void OnAfterInsertToDocument(CyAEC.Elements.AECElement aec)
        {
            // Applies the super properties from index 0 to the newly inserted element.
            SuperSlabToolPoly.CopyToElement(aec, DefaultProps[0] as SuperElement3DProperties);
        }
        /// <summary>
        /// Clears P1 to P3, the target and the polygon, leaves the cursor flags at Show, drops the
        /// plane and edge, and reports Running.
        /// </summary>
        protected override Tool.Result ResetTool()
        {
            P1 = null;
            P2 = null;
            P3 = null;
            TargetPoint = null;

            Poly.Points.Clear();
            UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Hide;
            UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Show;

            Referenceplane = null;
            RefEdge = null;
            return Tool.Result.Running;
        }
    }
}
