/*
 * Rectangle variant of the U-value area tool: the rectangular slab tool base collects a rectangle
 * on a reference plane, and the same UValueAreaElement is built from it. It reuses
 * UValueAreaToolPolyOnPlane's static helpers for the extra properties and for the after-insert
 * copy, and it registers each element with the active detail before insertion.
 */
using DortaRo.Elements.SlabElements;

using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyAEC.Elements;
using Brivelin.PrilaZo;
using DortaRo.Common.Tools;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue
{
	/// <summary>
	/// tool for the creation of the UValueAreaElement
	/// </summary>
	public class UValueAreaToolRectOnPlane : SlabToolBaseRect
	{
		/// <summary>
		/// constructor
		/// </summary>
		public UValueAreaToolRectOnPlane(Document doc, BFoil foil, string undoText) : base(doc, foil, undoText)
		{
			// Takes the registered U-value area properties or a fresh set, and adds them to
			// DefaultProps before the first reset.
			UValueAreaProperties noProps = Application.BaseProps.FindBaseProperties(typeof(UValueAreaElement), 0, typeof(UValueAreaProperties)) as UValueAreaProperties;

			if (noProps == null)
			{
				noProps = new UValueAreaProperties(typeof(UValueAreaElement), 0, true);
			}
			int num = DefaultProps.Add(noProps);

			Tool.Result result = ResetTool();
		}

		#region Implementation of abstract methods

		public override void CreateCursor()
		{
			cursor = new Cursor3dAreaRect(this);
		}

		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			// Same floor as the polygon tool: a thickness under 0.0001 becomes 0.01 on the passed
			// properties, and the element receives a clone of them.
			if(slabProps.Thickness < 0.0001)
			{
				slabProps.Thickness = 0.01;
			}
			return new UValueAreaElement(Document, slapEleMat, GetLocalPoly2(Matrix34.Invert(slapEleMat)), (slabProps as CyGUI.Base.CyDialogData).Clone() as UValueAreaProperties);
		}

		protected override void AddDefaultExtProperties(SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
		{
			UValueAreaToolPolyOnPlane.AddDefaultExtPropertiesProtected(DefaultProps, slabEle, slabProps);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			PsiDetail3DElement psiDetail3DElement = PsiTherm3D.GetActivePsiDetail3DElement();
			// Without an active detail element nothing is registered and insertion goes on.
			if (psiDetail3DElement != null)
			{
				int addResult = psiDetail3DElement.AddChildElement(aec, false);
			}
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			UValueAreaToolPolyOnPlane.AddUValuePpropertiesToElement(aec, DefaultProps[0] as UValueAreaProperties);
		}

		protected override Tool.Result ResetTool()
		{
			// Same reset as the polygon tool: picked points, target, polygon and reference data
			// are cleared, and the cursor flags end at None.
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.SnapOff;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.None;
			Referenceplane = null;
			RefEdge = null;
			return Result.OnlyDxPrio;
		}
		#endregion
	}
}
