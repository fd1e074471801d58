/*
 * Three drawing tools let the user pick a rectangle or polygon on a plane and turn it into a thin
 * boundary element: one tool makes BoundaryAreaElement objects, and two make BoundarySlabElement
 * objects. Each constructor fetches stored properties for the chosen BoundaryType, creating fresh
 * ones if none are stored, and adds them to DefaultProps, which the SlabToolBase hooks read later.
 * Before insertion, each new element is attached to the active PsiDetail3DElement when one exists.
 * After insertion, the slab tools copy the element's boundary values back into the first
 * DefaultProps entry. The slab tools share the static CopyDataToEle helpers of the polygon tool.
 */
using System;
using System.Windows.Forms;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;

using DortaRo.Common;
using DortaRo.Common.Tools;
using DortaRo.Elements;
using DortaRo.Elements.SlabElements;

using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
	/// <summary>
	/// Rectangle tool for boundary areas; its extra properties and after-insert step go through
	/// static helpers of BoundaryAreaToolPolyOnPlane.
	/// </summary>
	public class BoundaryAreaToolRectOnPlane : SlabToolBaseRect
	{
		public BoundaryAreaToolRectOnPlane(Document doc, BFoil foil, BoundaryType boundType, string undoText)
			: base(doc, foil, undoText)
		{
			int boundTypeId = (int)boundType;

			// Stored properties are keyed by element type and the numeric BoundaryType, so each
			// boundary type keeps its own defaults; when none are stored, a new set is created.
			BoundaryAreaProperties boundProps = Application.BaseProps.FindBaseProperties(typeof(BoundaryAreaElement), boundTypeId, typeof(BoundaryAreaProperties)) as BoundaryAreaProperties;
			if (boundProps == null)
			{
				boundProps = new BoundaryAreaProperties(typeof(BoundaryAreaElement), boundTypeId, true);
			}

			// This is also set on stored properties, so the data type always matches the boundType
			// the tool was opened with.
			boundProps.Data.type = boundType;

			int index = DefaultProps.Add(boundProps);

			// Starts the tool with no picked points and the cursor in plane mode.
			Tool.Result r = ResetTool();
		}

		public override void CreateCursor()
		{
			cursor = new Cursor3dAreaRect(this);
		}

		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			// Near-zero thickness is raised to 0.01: 0 or 0.00005 becomes 0.01, while 0.0001
			// stays. The change is made on the passed-in properties before they are cloned, so the
			// caller's object keeps it too.
			if (slabProps.Thickness < 0.0001)
			{
				slabProps.Thickness = 0.01;
			}

			// The outline is brought into the element's local frame by the inverse of the element
			// matrix, and the element receives its own clone of the properties.
			return new BoundaryAreaElement(this.Document, slapEleMat, GetLocalPoly2(Matrix34.Invert(slapEleMat)), slabProps.Clone() as BoundaryAreaProperties);
		}

		protected override void AddDefaultExtProperties(SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
		{
			BoundaryAreaToolPolyOnPlane.AddExtProperties(this.DefaultProps, slabEle, slabProps);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			// When no detail is active, no parent link is made here.
			PsiDetail3DElement detail3d = PsiTherm3D.GetActivePsiDetail3DElement();
			if (detail3d != null)
			{
				detail3d.AddChildElement(aec as IAECElement, false);
			}
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			// Passes the first DefaultProps entry cast to BoundaryAreaProperties; if that entry
			// has another type, the cast yields null.
			BoundaryAreaToolPolyOnPlane.CopyAreaProps(aec, this.DefaultProps[0] as BoundaryAreaProperties);
		}

		protected override Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			// Flags go to None before Plane, so the setter sees a reset before the plane mode is
			// chosen.
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.None;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.Plane;
			// Clearing the reference plane and edge keeps anything picked for the previous element
			// from carrying over.
			Referenceplane = null;
			RefEdge = null;

			return Result.Success;
		}
	}

	/// <summary>
	/// Polygon tool for boundary slabs; DefaultProps receives the boundary properties first and the
	/// slab properties second.
	/// </summary>
	public class BoundarySlabToolPolyOnPlane : SlabToolBase
	{
		public BoundarySlabToolPolyOnPlane(Document doc, BFoil foil, BoundaryType boundType, string undoText)
			: base(doc, foil, undoText)
		{
			int boundTypeId = (int)boundType;

			BoundaryPropertries3D boundProps = (BoundaryPropertries3D)Application.BaseProps.FindBaseProperties(typeof(BoundarySlabElement), boundTypeId, typeof(BoundaryPropertries3D));
			if (boundProps == null)
			{
				boundProps = new BoundaryPropertries3D(typeof(BoundarySlabElement), boundTypeId, boundType);
			}
			int index = DefaultProps.Add(boundProps);

			// Slab properties are looked up under id 0, not under the boundary type id.
			SlabNcBaseProperties slabProps = Application.BaseProps.FindBaseProperties(typeof(BoundarySlabElement), 0, typeof(BoundarySlabProperties)) as SlabNcBaseProperties;
			if (slabProps == null)
			{
				slabProps = new BoundarySlabProperties(typeof(BoundarySlabElement), boundTypeId, true);
			}
			int index2 = DefaultProps.Add(slabProps);

			Tool.Result r = ResetTool();
		}

		/// <summary>
		/// Clones every entry of props that does not equal defSlabProps onto the element. Boundary
		/// properties are inserted at index 0, ahead of the element's other properties, and the
		/// rest are appended. A null or empty list adds nothing. Example: with props [boundary,
		/// slab] and defSlabProps equal to the slab entry, only a clone of the boundary entry is
		/// inserted at the front.
		/// </summary>
		internal static void CopyDataToEle(BasePropertiesCollList props, SlabNcBaseElement ele, SlabNcBaseProperties defSlabProps)
		{
			if (props != null)
			{
				if (props.Count > 0)
				{
					for (int i = 0; i < props.Count; ++i)
					{
						if (defSlabProps.Equals(props[i]) == false)
						{
							if (props[i] is BoundaryPropertries3D)
							{
								ele.Properties.Insert(0, props[i].Clone() as BaseProperties);
							}
							else
							{
								int add0 = ele.Properties.Add(props[i].Clone() as BaseProperties);
							}
						}
					}
				}
			}
		}

		protected override void AddDefaultExtProperties(SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
		{
			CopyDataToEle(DefaultProps, slabEle, slabProps);
		}

		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			if (slabProps.Thickness < 0.0001)
			{
				slabProps.Thickness = 0.01;
			}

			return new BoundarySlabElement(this.Document, slapEleMat, GetLocalPoly2(Matrix34.Invert(slapEleMat)), slabProps.Clone() as BoundarySlabProperties);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			PsiDetail3DElement detail3d = PsiTherm3D.GetActivePsiDetail3DElement();
			if (detail3d != null)
			{
				detail3d.AddChildElement(aec as IAECElement, false);
			}
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			// Copies the new element's boundary values into the tool's first default entry, so the
			// next slab starts from them, then refreshes the PsiTherm3D control form.
			CopyDataToEle(aec as BoundarySlabElement, DefaultProps[0] as BoundaryPropertries3D);
            PsiTherm3D.UpdatePsiTherm3DCtrlForm();
		}

		/// <summary>
		/// Copies from the element into boundProps, the opposite direction to the list overload.
		/// Elements that are not boundary slabs are ignored, and any exception is swallowed.
		/// </summary>
		internal static void CopyDataToEle(AECElement ele, BoundaryPropertries3D boundProps)
		{
			try
			{
				BoundarySlabElement slab = ele as BoundarySlabElement;
				if (slab != null)
				{
					slab.BoundProps.CopyValuesTo(boundProps);
				}
			}
			catch
			{ }
		}

		protected override Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.None;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.Plane;
			Referenceplane = null;
			RefEdge = null;

			return Result.Success;
		}
	}

	/// <summary>
	/// Rectangle counterpart of BoundarySlabToolPolyOnPlane, with the same DefaultProps layout,
	/// reusing its static copy helpers.
	/// </summary>
	public class BoundarySlabToolRectOnPlane : SlabToolBaseRect
	{
		public BoundarySlabToolRectOnPlane(Document doc, BFoil foil, BoundaryType boundType, string undoText)
			: base(doc, foil, undoText)
		{
			int boundTypeId = (int)boundType;

			BoundaryPropertries3D boundProps = (BoundaryPropertries3D)Application.BaseProps.FindBaseProperties(typeof(BoundarySlabElement), boundTypeId, typeof(BoundaryPropertries3D));
			if (boundProps == null)
			{
				boundProps = new BoundaryPropertries3D(typeof(BoundarySlabElement), boundTypeId, boundType);
			}
			int index = DefaultProps.Add(boundProps);

			SlabNcBaseProperties slabProps = Application.BaseProps.FindBaseProperties(typeof(BoundarySlabElement), 0, typeof(BoundarySlabProperties)) as SlabNcBaseProperties;
			if (slabProps == null)
			{
				slabProps = new BoundarySlabProperties(typeof(BoundarySlabElement), boundTypeId, true);
			}
			int index2 = DefaultProps.Add(slabProps);

			Tool.Result r = ResetTool();
		}

		protected override SlabNcBaseElement NewSlabElement(Matrix34 slapEleMat, SlabNcBaseProperties slabProps)
		{
			if (slabProps.Thickness < 0.0001)
			{
				slabProps.Thickness = 0.01;
			}

			return new BoundarySlabElement(this.Document, slapEleMat, GetLocalPoly2(Matrix34.Invert(slapEleMat)), slabProps.Clone() as BoundarySlabProperties);
		}

		protected override void AddDefaultExtProperties(SlabNcBaseElement slabEle, SlabNcBaseProperties slabProps)
		{
			BoundarySlabToolPolyOnPlane.CopyDataToEle(this.DefaultProps, slabEle, slabProps);
		}

		protected override void OnBeforeInsertToDocument(AECElement aec)
		{
			PsiDetail3DElement detail3d = PsiTherm3D.GetActivePsiDetail3DElement();
			if (detail3d != null)
			{
				int res = detail3d.AddChildElement(aec as IAECElement, false);
			}
		}

		protected override void OnAfterInsertToDocument(AECElement aec)
		{
			BoundarySlabToolPolyOnPlane.CopyDataToEle(aec as BoundarySlabElement, DefaultProps[0] as BoundaryPropertries3D);
            PsiTherm3D.UpdatePsiTherm3DCtrlForm();
		}

		protected override Tool.Result ResetTool()
		{
			P1 = null;
			P2 = null;
			P3 = null;
			TargetPoint = null;
			this.Poly.Points.Clear();
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.None;
			UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.Plane;
			Referenceplane = null;
			RefEdge = null;

			return Result.Success;
		}
	}
}
