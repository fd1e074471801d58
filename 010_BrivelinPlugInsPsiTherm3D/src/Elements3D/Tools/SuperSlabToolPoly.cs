/*
 * Builds SuperSlabElement objects from a drawn outline and attaches each new slab to the active
 * PsiDetail3DElement before it is inserted. After insertion it hands the tool's super-element
 * defaults to CopyToElement. The constructor fills DefaultProps with the SuperElement3DProperties
 * first and the slab properties second. It then calls ResetTool, so the first pick starts from an
 * empty outline and a preset reference plane.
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
	public class SuperSlabToolPoly : SlabToolBase
	{
		public SuperSlabToolPoly(Document doc, BFoil foil, string undoText) :
			base(doc, foil, undoText)
		{
			SuperElement3DProperties prop_0 = (SuperElement3DProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperBarElement), 0, typeof(SuperElement3DProperties));
			if (prop_0 == null)
			{
				prop_0 = new SuperElement3DProperties(typeof(SuperBarElement), 0);
			}
			// Added first because OnAfterInsertToDocument reads this entry back as
			// DefaultProps[0]; swapping the two Add calls would hand CopyToElement the slab
			// properties instead.
			int idx_0 = this.DefaultProps.Add(prop_0);
			SlabNcBaseProperties prop_1 = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperSlabElement), 1, typeof(SuperSlabProperties)) as SlabNcBaseProperties;
			if (prop_1 == null)
			{
				prop_1 = new SuperSlabProperties(typeof(SuperSlabElement), 0, true);
			}
			this.DefaultProps.Add(prop_1);

			ResetTool();
		}

		#region Template methods

		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			// A thickness below Misc.SMALL, for example 0, is raised to 0.01 before the element is
			// built; this writes into the passed properties themselves, not only into the copy.
			if (slabProps.Thickness < Misc.SMALL)
			{
				slabProps.Thickness = 0.01;
			}
			// The element gets its own clone of the properties, and the outline is taken through
			// the inverse of slapEleMat so its points are expressed relative to the slab's matrix.
			return new SuperSlabElement(base.Document, slapEleMat, base.GetLocalPoly2(Matrix34.Invert(slapEleMat)), slabProps.Clone() as SuperSlabProperties);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			PsiDetail3DElement parent = PsiTherm3D.GetActivePsiDetail3DElement();
			if (parent != null) { int pid = parent.AddChildElement(aec, false); }
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			CopyToElement(aec, this.DefaultProps[0] as SuperElement3DProperties);	
		}

		internal static void CopyToElement(AECElement element, SuperElement3DProperties source)
		{
			// Only SuperSlabElement targets are handled; a null element, any other element type
			// and every exception thrown during the copy are silently ignored.
			try
			{
				SuperSlabElement ses = element as SuperSlabElement;
				if (ses != null)
				{
					ses.SuperProps.CopyValuesTo(source);
				}
			}
			catch
			{
			}
		}

		protected override Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			RefEdge = null;

			// The flags are cleared before the face flag is set, so no earlier cursor mode stays
			// combined with it; the reference plane restarts from the values (0,0,0) and (0,0,1).
			UniversalCursor3D.CursorFlags = 0;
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
