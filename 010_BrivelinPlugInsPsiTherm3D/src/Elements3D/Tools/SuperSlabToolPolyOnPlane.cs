/*
 * Point-picking variant of the super-slab tool. It creates SuperSlabElement objects the same way
 * as SuperSlabToolPoly and attaches them to the active PsiDetail3DElement. After insertion it
 * reuses SuperSlabToolPoly.CopyToElement. Its ResetTool switches the cursor to point snapping and
 * leaves the reference plane unset instead of presetting one.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;


using Brivelin.CyMath;

using Brivelin.CyAEC.Elements;

using Brivelin.DalraVel;

using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;

using DortaRo;
using DortaRo.Elements.SlabElements;
using DortaRo.Common.Tools;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
	public class SuperSlabToolPolyOnPlane : SlabToolBase
	{
		public SuperSlabToolPolyOnPlane(Document doc, BFoil foil, string undoText)
			: base(doc, foil, undoText)
		{
			SuperElement3DProperties prop_0 = (SuperElement3DProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperBarElement), 0, typeof(SuperElement3DProperties));
			if (prop_0 == null)
			{
				prop_0 = new SuperElement3DProperties(typeof(SuperBarElement), 0);
			}
			// Must stay the first entry, since OnAfterInsertToDocument reads DefaultProps[0] as
			// SuperElement3DProperties.
			int idx_0 = this.DefaultProps.Add(prop_0);
			SlabNcBaseProperties prop_1 = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperSlabElement), 0, typeof(SuperSlabProperties)) as SlabNcBaseProperties;
			if (prop_1 == null)
			{
				prop_1 = new SuperSlabProperties(typeof(SuperSlabElement), 0, true);
			}
			int idx_1 = this.DefaultProps.Add(prop_1);

			ResetTool();
		}

		#region Template methods

		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			// For example, a thickness of 0 becomes 0.01 here, and the clone passed to the element
			// carries that value.
			if (slabProps.Thickness < Misc.SMALL)
			{
				slabProps.Thickness = 0.01;
			}
			return new SuperSlabElement(base.Document, slapEleMat, base.GetLocalPoly2(Matrix34.Invert(slapEleMat)), slabProps.Clone() as SuperSlabProperties);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			PsiDetail3DElement parent = PsiTherm3D.GetActivePsiDetail3DElement();
			if (parent != null) { parent.AddChildElement(aec, false); }
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			// Reuses the static helper from SuperSlabToolPoly, so slabs from both tools get the
			// same post-insert handling, including its silent skip of other element types.
			SuperSlabToolPoly.CopyToElement(aec, this.DefaultProps[0] as SuperElement3DProperties);
		}

		protected override Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();

			UniversalCursor3D.CursorFlags = 0;
			// Point snapping here, where the polygon and rectangle tools use face snapping.
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.E_CURSOR3DUNIVERSAL_POINT;

			// Left null so no plane from a previous outline carries over into the next one.
			Referenceplane = null;
			RefEdge = null;
			return Result.CONTINUE;
		}
		#endregion
	}
}
