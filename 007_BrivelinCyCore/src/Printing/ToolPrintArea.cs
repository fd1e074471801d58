using System;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Printing
{
	/// <summary>
	/// Lets the user place a print area in a 2D view and prints it
	/// </summary>
	public class ToolPrintArea : ToolOnePoint
	{
		private Vector2		minPos;
		private Vector2		maxPos;
		private System.Windows.Forms.Cursor		oldCursor = null;
		private IViewMapGeo	oldViewMap = null;

		public ToolPrintArea(Document doc, BFoil foil, Vector2 min, Vector2 max)
		: base(doc, foil, "", new CursorPrintArea(null, min, max),
		Tool.ExclusiveMode.Exclusive)
		{
			minPos = min;
			maxPos = max;

			//allow crossing between 2D views and lofting views
			restrictToWorkingPlane = false;
			// The four corners of the area, mapped into world coordinates, become toggle offsets
			// so the area can be snapped by any corner; the returned index is not used.
			ViewMap2D viewMap = startViewMap as ViewMap2D;
			if (viewMap != null)
			{
				int toggle = 0;
				toggle = ToggleOffsets.Add(viewMap.ViewManCtoWorldC(min));
				toggle = ToggleOffsets.Add(viewMap.ViewManCtoWorldC(new Vector2(max.x,
					min.y)));
				toggle = ToggleOffsets.Add(viewMap.ViewManCtoWorldC(max));
				toggle = ToggleOffsets.Add(viewMap.ViewManCtoWorldC(new Vector2(min.x,
					max.y)));
			}
		}

		/// <summary>
		/// Is executed when the mouse cursor enters the (3DView)
		/// </summary>
		/// <param name="sender">Information about the sender</param>
		/// <param name="e">Event arguments</param>
		/// <returns></returns>
		public override Tool.Result
			OnMouseEnter(object sender, EventArgs e,
				IViewMapGeo viewMap)
		{
			if (viewMap != null)
			{
				// Other views cannot take the print point, so they show the "No" cursor; the
				// cursor and view it was set on are kept to restore it on leave or finish.
				if (viewMap != startViewMap)
				{
					oldCursor = viewMap.ViewForm.Cursor;
					oldViewMap = viewMap;
					viewMap.ViewForm.Cursor = System.Windows.Forms.Cursors.No;
				}
			}

			return base.OnMouseEnter(sender, e, viewMap);
		}

		/// <summary>
		/// Is executed when the mouse cursor leaves the (2DView oder 3DView)
		/// </summary>
		/// <param name="sender">Information about the sender</param>
		/// <param name="e">Event arguments</param>
		/// <returns></returns>
		public override Tool.Result OnMouseLeave(object sender,
			EventArgs e, IViewMapGeo viewMap)
		{
			if (viewMap != null)
			{
				if (viewMap != startViewMap)
				{
					// I'm not sure whether the object at oldViewMap still
					// exists...
					if ((oldViewMap != null) && (oldViewMap == viewMap))
					{
						viewMap.ViewForm.Cursor = oldCursor;
					}
					else if (oldViewMap != null)
					{
						oldViewMap.ViewForm.Cursor = oldCursor;
					}
					oldCursor = null;
					oldViewMap = null;
				}
			}

			return base.OnMouseLeave(sender, e, viewMap);
		}

		public override Tool.Result OnMouseDown(object sender, MouseEventArgs e,
			IViewMapGeo viewMap)
		{
			// Clicks are passed on only in the start view; clicks in other views are swallowed and
			// the tool goes on.
			if (viewMap == startViewMap)
			{
				return base.OnMouseDown(sender, e, viewMap);
			}

			return Tool.Result.GoOn;
		}

		public override Tool.Result OnKeyDown(object sender, KeyEventArgs e,
			IViewMapGeo viewMap)
		{

			Tool.Result res = Tool.Result.GoOn;
			switch (e.KeyCode)
			{
				case Keys.Return:
					// The cursor is cleared from all views before finishing so the area frame does
					// not stay on screen.
					UpdateAllViews(ViewUpdateReason.ClearCursor);

					res = Finish(false);
					break;

				case Keys.Escape:
					UpdateAllViews(ViewUpdateReason.ClearCursor);

					res = Finish(true);
					break;

				default:
					res = base.OnKeyDown(sender, e, viewMap);
					break;

			}

			return res;
		}

		public override Tool.Result Finish(bool aborted)
		{
			// The cursor is restored only while a view is remembered, which happens only while the
			// mouse is inside a view other than the start view.
			if (oldCursor != null)
			{
				if (oldViewMap != null)
				{
					// I'm not sure whether the object at oldViewMap still exists...
					oldViewMap.ViewForm.Cursor = oldCursor;
					oldCursor = null;
					oldViewMap = null;
				}
			}

			// Print the view now
			if (!aborted)
			{
				Application.PrintDocument.PrintView(startViewMap);
			}

			return Tool.Result.Done;
		}

		protected override Tool.Result TransferPoint(Vector3 point)
		{
			Tool.Result res = base.TransferPoint(point);
			UpdateAllViews(ViewUpdateReason.ClearCursor);

			// The active toggle offset is added so the picked point is the chosen corner of the
			// area rather than its origin.
			point += ToggleOffset;
			ViewMap2D viewMap = startViewMap as ViewMap2D;
			// Only a 2D view can map the point to view coordinates; in any other view the tool
			// exits without printing.
			if (viewMap == null)
			{
				return Tool.Result.Exit;
			}

			// The area keeps its size and is shifted by the point in view coordinates; with min
			// (0,0), max (210,297) and a point at (10,5), the area runs from (10,5) to (220,302).
			Vector2 o = viewMap.WorldCtoViewManC(point);
			BBox2 area = new BBox2(minPos + o, maxPos + o);

			Application.PrintDocument.PrintViewArea(viewMap, area);

			return Tool.Result.Done;
		}

		/// <summary>
		/// Sets the text viewd in the statusbar for this tool.
		/// </summary>
		public override void SetStatusbarText()
		{
			Application.StatusbarText =
				ResourceHelper.GetString("101310");
		}
	}
}
