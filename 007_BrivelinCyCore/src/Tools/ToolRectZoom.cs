/*
 * Zooms a view to a rectangle the user drags with the left mouse button. Mouse moves track the
 * cursor in world coordinates. The rubber band is redrawn only once the drag passes a small
 * minimum distance. Releasing the button converts both corners into the view's own coordinate
 * space and passes the normalized box to ZoomRect: device pixels in 3D views, view-manager
 * coordinates in 2D views. Other buttons, and releases without a start point, fall back to the
 * base rectangle tool.
 */
using System.Windows.Forms;

using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.CyCore.Tools
{
	public class ToolRectZoom : ToolRectangle
	{
		/// <summary>
		/// World-coordinate distance below which a drag counts as a click, so no rectangle is
		/// drawn.
		/// </summary>
		private static readonly double MinDragDistance = 0.02;

		/// <summary>
		/// The cursor argument is not passed on; the zoom cursor created below replaces it.
		/// </summary>
		public ToolRectZoom(Document doc, BFoil foil, string undoText, Cursor cursor,
			ExclusiveMode exclusiveMode, int nPoints, RectType rectType)
			: base(doc, foil, undoText, null, exclusiveMode, nPoints, rectType)
		{
			restrictToWorkingPlane = false;
			this.cursor = new CursorRectZoom(this);
		}

		public override Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			// Moving without the left button held only clears the cursor; coordinates are not
			// tracked then.
			if (e.Button != MouseButtons.Left)
			{
				UpdateAllViews(ViewUpdateReason.ClearCursor);
				return Result.GoOn;
			}

			currentPixPoint.X = e.X;
			currentPixPoint.Y = e.Y;
			// The previous point is kept so the views are redrawn only when the point actually
			// changed.
			lastCurrentPoint = currentPoint;
			currentPoint = viewMap.DCtoWC(currentPixPoint);
			Application.SetCurrentCoordinates(currentPoint);
			SetStatusbarText();

			// While Count is zero no corner has been picked, so there is no rectangle to draw.
			if (Count == 0)
			{
				return Result.GoOn;
			}

			if (StartPoint.GetDistanceTo(currentPoint) < MinDragDistance)
			{
				UpdateAllViews(ViewUpdateReason.ClearCursor);
				return Result.GoOn;
			}

			if (currentPoint != lastCurrentPoint)
			{
				UpdateAllViews(ViewUpdateReason.ReplaceCursor);
			}

			return Result.GoOn;
		}

		public override Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
		{
			if (e.Button == MouseButtons.Left)
				startViewMap = viewMap;
			return base.OnMouseDown(sender, e, viewMap);
		}

		public override Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
		{
			var vmg = viewMap as ViewMapGeo;
			if (e.Button == MouseButtons.Left)
			{
				if (vmg != null && StartPoint != null)
				{
					BBox2 bBox = null;
					if (viewMap is ViewMap3D)
					{
						var p1 = vmg.WCtoDC(StartPoint);
						var p2 = vmg.WCtoDC(currentPoint);
						// Min and max normalize the corners, so drag direction doesn't matter:
						// dragging from (120, 40) to (20, 90) gives the box (20, 40) to (120, 90).
						bBox = new BBox2(Util.Min(p1.X, p2.X), Util.Min(p1.Y, p2.Y), Util.Max(p1.X, p2.X), Util.Max(p1.Y, p2.Y));
					}
					else
					{
						var vm2d = viewMap as ViewMap2D;
						if (vm2d != null)
						{
							var p1 = vm2d.WorldCtoViewManC(StartPoint);
							var p2 = vm2d.WorldCtoViewManC(currentPoint);
							bBox = new BBox2(Util.Min(p1.x, p2.x), Util.Min(p1.y, p2.y), Util.Max(p1.x, p2.x), Util.Max(p1.y, p2.y));
						}

					}

					// If the view is neither 3D nor 2D no zoom happens, but the cursor is still
					// cleared and Done is returned without calling the base handler.
					if (bBox != null)
						vmg.ZoomRect(bBox);
					UpdateAllViews(ViewUpdateReason.ClearCursor);
					return Result.Done;
				}
			}

			return base.OnMouseUp(sender, e, viewMap, contextMenu);
		}
	}
}
