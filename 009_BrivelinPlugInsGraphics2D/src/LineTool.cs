using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;

namespace Brivelin.PlugIns.Graphics2D
{
	/// <summary>
	/// Line tool (LineConnected): each point after the first ends a line from the point before, with the line properties last chosen.
	/// </summary>
	public class LineTool : ToolTwoPoints
	{
		private Line2DProperties lineProps;

		public LineTool(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode)
			: base(doc, foil, undoText, cursor, exclusiveMode)
		{
			this.restrictToWorkingPlane = false;
			lineProps = CyCore.Application.BaseProps.FindBaseProperties(typeof(BaseLine), 0) as Line2DProperties;
			if (lineProps == null)
			{
				lineProps = new Line2DProperties(typeof(BaseLine), 0);
			}
			if (cursor == null)
			{
				CreateCursor();
			}
		}

		protected virtual void CreateCursor()
		{
			cursor = new CursorStandard(this, CursorStandard.CursorType.RubberLine);
		}

		protected override Tool.Result TransferPoint(Vector3 point)
		{
			Tool.Result result = base.TransferPoint(point);
			if (result == Tool.Result.Done)
			{
				CreateLineAndInsert();
				// LineConnected: the next line starts where this one ended (Esc or the menu's cancel releases it,
				// ToolTwoPoints' count 1 handling); the tool runs until its menu's exit, as 009's other tools do
				StartPoint = new Vector3(CurrentPoint);
				Count = 1;
				result = Tool.Result.GoOn;
			}
			return result;
		}

		protected virtual void CreateLineAndInsert()
		{
			this.UpdateAllViews(ViewUpdateReason.ClearCursor);

			bool viewSpecific = false;
			ViewMan2D vm2 = startViewMap.ViewMan as ViewMan2D;
			if (vm2 != null)
			{
				viewSpecific = vm2.PrefersViewSpecific;
			}

			BaseLine newLine = new BaseLine(this.document, viewSpecific, StartPoint, CurrentPoint, lineProps);
			if (newLine.IsViewSpecific)
			{
				document.InsertExclusively(newLine, startViewMap, this.undoText);
			}
			else
			{
				document.Insert(newLine, foil, this.undoText);
			}
		}

		public override BasePropertiesCollList Properties
		{
			get
			{
				BasePropertiesCollList colProps = new BasePropertiesCollList();
				colProps.Add(lineProps);
				return colProps;
			}
		}
	}
}
