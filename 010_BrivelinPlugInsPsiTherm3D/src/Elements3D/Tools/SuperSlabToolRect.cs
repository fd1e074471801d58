/*
 * Rectangle variant of the super-slab tool, built on SlabToolBaseRect. The outline comes from the
 * rectangle base. Element creation, attachment to the active PsiDetail3DElement and the
 * post-insert call to SuperSlabToolPoly.CopyToElement work as in the polygon tool. ResetTool, also
 * run from the constructor, clears the picks and presets face snapping with a fixed reference
 * plane.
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
	public class SuperSlabToolRect : SlabToolBaseRect
	{
		public SuperSlabToolRect(Document doc, BFoil foil, string undoText) :
			base(doc, foil, undoText)
		{
			SuperElement3DProperties prop_0 = (SuperElement3DProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperBarElement), 0, typeof(SuperElement3DProperties));
			if (prop_0 == null)
			{
				prop_0 = new SuperElement3DProperties(typeof(SuperBarElement), 0);
			}
			// Kept as the first entry because OnAfterInsertToDocument reads DefaultProps[0] as
			// SuperElement3DProperties.
			int idx_0 = this.DefaultProps.Add(prop_0);
			SlabNcBaseProperties prop_1 = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperSlabElement), 1, typeof(SuperSlabProperties)) as SlabNcBaseProperties;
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
			// Uses a fixed limit of 0.0001 rather than Misc.SMALL: a thickness of 0.00005 becomes
			// 0.01, while 0.0002 is kept.
			if (slabProps.Thickness < 0.0001)
			{
				slabProps.Thickness = 0.01;
			}
			// The new element receives a clone, so later edits to the tool's defaults do not reach
			// it; the outline is mapped through the inverse of slapEleMat.
			return new SuperSlabElement(base.Document, slapEleMat, base.GetLocalPoly2(Matrix34.Invert(slapEleMat)), slabProps.Clone() as SuperSlabProperties);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			PsiDetail3DElement parent = PsiTherm3D.GetActivePsiDetail3DElement();
			if (parent != null) { int pid = parent.AddChildElement(aec, false); }
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			SuperSlabToolPoly.CopyToElement(aec, this.DefaultProps[0] as SuperElement3DProperties);
		}

		protected override Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			RefEdge = null;


			UniversalCursor3D.CursorFlags = 0;
			// Cleared first so only the face flag remains active.
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.E_CURSOR3DUNIVERSAL_FACE;
			TargetPoint = new Vector3();
			referencePlane = new PlanePN(0, 0, 0, 0, 0, 1);
			ReferenceplaneMatrix = new Matrix34();
			ReferenceplaneMatrixInvers = new Matrix34();
			return Result.CONTINUE;
		}
		#endregion
	}
}
