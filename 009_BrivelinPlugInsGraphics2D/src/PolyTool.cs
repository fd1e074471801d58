using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.PlugIns.Graphics2D
{
	/// <summary>
	/// Polyline and polygon tool: the points given become a polyline (open) or a polygon (closed) with the
	/// properties last chosen, once the tool is finished or the first point is given again.
	/// </summary>
	public class PolyTool : ToolPolygon
	{
		private Filled2DProperties polyProps;

		public PolyTool(Document doc, BFoil foil, string undoText, ToolPolygon.PolyType polyType)
			: base(doc, foil, undoText, null, ExclusiveMode.Exclusive, polyType)
		{
			this.restrictToWorkingPlane = false;
			polyProps = CyCore.Application.BaseProps.FindBaseProperties(typeof(BasePoly), 0) as Filled2DProperties;
			if (polyProps == null)
			{
				polyProps = new Filled2DProperties(typeof(BasePoly), 0, Filled2DType.Poly);
			}
			CreateDefaultCursor(false);
		}

		protected override Tool.Result TransferPoint(Vector3 point)
		{
			Tool.Result result = base.TransferPoint(point);
			if (result == Tool.Result.Done)
			{
				InsertPoly();
			}
			return result;
		}

		public override Tool.Result Finish(bool aborted)
		{
			if (!aborted)
			{
				InsertPoly();
			}
			return base.Finish(aborted);
		}

		/// <summary>Enter finishes the outline (ToolPolygon's DoneByEnter): the points so far are inserted.</summary>
		public override Tool.Result OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e, IViewMapGeo viewMap)
		{
			Tool.Result result = base.OnKeyDown(sender, e, viewMap);
			if (result == Tool.Result.Done)
			{
				InsertPoly();
			}
			return result;
		}

		private void InsertPoly()
		{
			Poly3 poly = new Poly3(Poly);
			Poly.Points.Clear();
			// The first point given again closes the outline; it is not a vertex of its own.
			if (poly.PointCount > 2 && poly.Points[0].Equals(poly.Points[poly.PointCount - 1]))
			{
				poly.Points.RemoveAt(poly.PointCount - 1);
			}
			if (poly.PointCount < 2)
			{
				return;
			}
			poly.Closed = (this.Type == PolyType.Closed);

			this.UpdateAllViews(ViewUpdateReason.ClearCursor);
			ViewMan2D vm2 = startViewMap.ViewMan as ViewMan2D;
			bool viewSpecific = vm2 != null && vm2.PrefersViewSpecific;
			BasePoly newObj = new BasePoly(document, viewSpecific, poly, polyProps);
			if (newObj.IsViewSpecific)
			{
				document.InsertExclusively(newObj, startViewMap, this.undoText);
			}
			else
			{
				document.Insert(newObj, foil, this.undoText);
			}
		}

		public override BasePropertiesCollList Properties
		{
			get
			{
				BasePropertiesCollList colProps = new BasePropertiesCollList();
				colProps.Add(polyProps);
				return colProps;
			}
		}
	}
}
