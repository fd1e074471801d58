/*
 * Collects two or three corner points through ToolRectangle, works out the four corners and
 * inserts a BaseRect with the shared rectangle properties. It goes either into the start view map
 * when view-specific, or into the foil. After each rectangle the points are reset, so the tool
 * keeps drawing.
 */
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.PlugIns.Graphics2D
{
	/// <summary>
	/// Rectangle tool: by two corners, or by one side and the width.
	/// </summary>
	public class RectTool : ToolRectangle
	{
		private Filled2DProperties rectProps;

		public RectTool(Document doc, BFoil foil, string undoText, int nPoints, ToolRectangle.RectType rectType)
			: base(doc, foil, undoText, null, ExclusiveMode.Exclusive, nPoints, rectType)
		{
			this.restrictToWorkingPlane = false;
			// A new property set is made only when the application holds none for BaseRect.
			rectProps = CyCore.Application.BaseProps.FindBaseProperties(typeof(BaseRect), 0) as Filled2DProperties;
			if (rectProps == null)
			{
				rectProps = new Filled2DProperties(typeof(BaseRect), 0, Filled2DType.Rect);
			}
			CreateDefaultCursor(false);
		}

		protected override Tool.Result TransferPoint(Vector3 point)
		{
			// GoOn is returned whatever the base gives; after Done the points and count are
			// cleared so the next click starts a new rectangle.
			if (base.TransferPoint(point) == Result.Done)
			{
				FinishRect();
				Points.Clear();
				Count = 0;
			}
			return Tool.Result.GoOn;
		}

		private void FinishRect()
		{
			this.UpdateAllViews(ViewUpdateReason.ClearCursor);
			ViewMan2D vm2 = startViewMap.ViewMan as ViewMan2D;
			bool viewSpecific = vm2 != null && vm2.PrefersViewSpecific;
			Vector3 p1, p2, p3, p4;
			if (this.Type == RectType.ThreePoints)
			{
				// By one side: the third point's distance from the first side gives the width.
				Line3 line = new Line3(Points[0], Points[1]);
				// The offset runs square from the first side to the third point: side
				// (0,0,0)-(4,0,0) with third point (1,3,0) gives offset (0,3,0), corners (4,3,0)
				// and (0,3,0).
				Vector3 offset = Points[2] - line.PerpendicularPoint(Points[2]);
				p1 = Points[0];
				p2 = Points[1];
				p3 = Points[1] + offset;
				p4 = Points[0] + offset;
			}
			else
			{
				p1 = Points[0];
				p3 = Points[1];
				// p1 and p3 are diagonal corners; p2 and p4 swap their x and y and take p1's z.
				p2 = new Vector3(p3.x, p1.y, p1.z);
				p4 = new Vector3(p1.x, p3.y, p1.z);
			}
			BaseRect newObj = CreateBaseRect(viewSpecific, p1, p2, p3, p4, true);
			if (newObj == null)
			{
				return;
			}
			if (newObj.IsViewSpecific)
			{
				document.InsertExclusively(newObj, startViewMap, this.undoText);
			}
			else
			{
				document.Insert(newObj, foil, this.undoText);
			}
		}

		protected virtual BaseRect CreateBaseRect(bool viewSpecific, Vector3 p1, Vector3 p2, Vector3 p3, Vector3 p4, bool showUserMessage)
		{
			// Only sides p1-p2 and p1-p4 are checked; a zero side gives null, which FinishRect
			// skips.
			if (Util.NearZero(p1.GetDistanceTo(p2)) || Util.NearZero(p1.GetDistanceTo(p4)))
			{
				if (showUserMessage)
				{
					MessageBox.Show(null, ResourceHelper.GetString("ui2D.ErrorSize"), ResourceHelper.GetString("ui2D.ErrorCreateRect"),
						MessageBoxButtons.OK, MessageBoxIcon.Hand);
				}
				return null;
			}
			return new BaseRect(document, viewSpecific, p1, p2, p3, p4, rectProps);
		}

		public override BasePropertiesCollList Properties
		{
			get
			{
				BasePropertiesCollList colProps = new BasePropertiesCollList();
				colProps.Add(rectProps);
				return colProps;
			}
		}
	}
}
