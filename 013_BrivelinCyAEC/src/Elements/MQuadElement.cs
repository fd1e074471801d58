using System;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyAEC.Elements.OpeningConstruction;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// The bar editor's selectable bar: shows the contour of one bar of an arrangement (centred on the
	/// arrangement's area, as the editor draws it); selecting it selects BarEdge.
	/// </summary>
	public class MQuadElement : BaseObject
	{
		private BarBase barEdge;

		public MQuadElement(Document doc, BarBase bar) : base(doc)
		{
			barEdge = bar;
		}

		public MQuadElement(MQuadElement source) : base(source)
		{
			barEdge = source.barEdge;
		}

		/// <summary>The bar this element shows.</summary>
		public BarBase BarEdge
		{
			get { return barEdge; }
		}

		public override bool IsMutableBy(Modifications modification)
		{
			return false;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (barEdge == null || barEdge.Contour == null)
			{
				return;
			}
			Poly2 poly = (Poly2)barEdge.Contour.Clone();
			if (barEdge.Parent != null && barEdge.Parent.AreaContour != null)
			{
				poly.Translate(-barEdge.Parent.AreaContour.GetCenter());
			}
			viewMan.InsertPoly2Ex(this, new Poly2Ex(poly), LineProperties.Empty, FillProperties.Empty,
				V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		public override object Clone()
		{
			MQuadElement temp = new MQuadElement(this);
			temp.objectGuid = Guid.NewGuid();
			return temp;
		}

		public override object CloneUndo()
		{
			return new MQuadElement(this);
		}
	}
}
