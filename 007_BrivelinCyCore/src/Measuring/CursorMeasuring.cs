using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;

namespace Brivelin.CyCore.Measuring
{

	/// <summary>
	/// Description of cursor that shows distance between two points.
	/// The cursor displays the distance between two points.
	///
	/// </summary>
	public class CursorMeasuring : Cursor
	{
		private Font font;
		public CursorMeasuring(Tool tool) : base(tool)
		{
			font = new Font("CyCore_14.143", 10);
		}

		/// <summary>
		/// The arrow height and width should be same size as printer dot or
		/// 0.1mm.
		/// </summary>
		static double max = 0.1;

		public override void Draw(Graphics graphics, IViewMapGeo viewMap,
			Vector3 point)
		{
			base.Draw(graphics, viewMap, point);

			// Drawing happens only for a measuring tool, in a 2D view of the same view manager as
			// the start, after the first point is taken.
			Point mousePt = viewMap.WCtoDC(point);
			MeasuringTool measuringTool = Tool as MeasuringTool;
			if (measuringTool == null)
			{
				return;
			}

			if (viewMap.ViewMan != measuringTool.StartViewMap.ViewMan)
			{
				// Not on same plane
				return;
			}

			ViewMap2D viewMap2D = viewMap as ViewMap2D;
			if (viewMap2D == null)
			{
				// Not a 2D View
				return;
			}

			if (measuringTool.Count < 1)
			{
				// Not enough points measured yet
				return;
			}

			switch (measuringTool.Type)
			{
				case MeasuringType.Distance:

					//We are measuring the distance
					if (measuringTool.Count == 1)
					{
						draw(graphics, viewMap2D, measuringTool.StartPoint, point);
					}
					break;

				case MeasuringType.LinePoint:
					//We are measuring the distance between a line and a point
					if (measuringTool.Count == 1)
					{
						if (measuringTool.SnapLine != null)
						{
							//a line segment has been selected
							Vector2 sp = viewMap2D.WorldCtoViewManC(measuringTool.SnapLine.p1);
							Vector2 ep = viewMap2D.WorldCtoViewManC(measuringTool.SnapLine.p2);
							Vector2 mp = viewMap2D.WorldCtoViewManC(point);

							// Second point is (mousePos +
							// vertical-direction-screen_pixels), but measured
							// in part coordinates
							Vector2 v2 = viewMap2D.WorldCtoViewManC(point + measuringTool.Direction);

							Intersection2.LineIntersectionResult intRes =
								Intersection2.IntersectionTwoLines(sp, ep, mp, v2);

							// Intersection between SnapLine and the line trough
							// point which is orthogonal to onscreen up_vector.
							if (intRes.Hit)
							{
								// The start point is overwritten on every redraw, so it always
								// follows the current cursor position.
								measuringTool.StartPoint = viewMap2D.ViewManCtoWorldC(intRes.IntersectionPoint);
								draw(graphics, viewMap2D, measuringTool.StartPoint,
									point);
							}
						}
					}
					break;
			} // Swith
		}

		//length of an arrow head for a measured line of the given length
		static internal double ArrowLength(double length)
		{
			// Arrow length is a quarter of the line, capped at max; a line of 0.2 gives 0.05, a
			// line of 2 gives 0.1.
			return Math.Min(max, length /4);
		}

		//half width of an arrow head for a measured line of the given length
		static internal double ArrowWidth(double length)
		{
			// Half width is a quarter of the length, so the arrow head is twice as long as it is
			// wide.
			return ArrowLength(length)/4;
		}

		private void draw(Graphics gr, ViewMap2D vm,
			Vector3 point, Vector3 curPos)
		{
			//remember the transformation
			GraphicsState gs = gr.Save();
			Matrix transform = gr.Transform;

			int x = 0;
			int y = 0;
			if (transform != null)
			{
				// The existing offset of the graphics transform is read so it can be added again
				// after the rotation matrix replaces it.
				x = (int) transform.OffsetX;
				y = (int) transform.OffsetY;
			}

			try
			{
				Vector3 start = (vm.ViewMan as ViewMan2D).WCtoViewManC(point);
				Vector3 end =
					(vm.ViewMan as ViewMan2D).WCtoViewManC(curPos) - start;

				Point p1 = vm.WCtoDC(point);
				Point p2 = vm.WCtoDC(curPos);

				//draw measure line
				gr.DrawLine(Pens.Black, p1, p2);

				//First Arrow
				Vector2 spVM = vm.WorldCtoViewManC(point);
				Vector2 epVM = vm.WorldCtoViewManC(curPos);
				//the exact end point of arrow is the same position as the start point
				double length = spVM.GetDistanceTo(epVM);
				Vector2 v1 = epVM.SubtractNormalized(spVM);
				Vector2 end1 = epVM.AddedToPoint(
					ArrowLength(length), v1.Inverted());
				Vector2 c1 = end1.AddedToPoint(
					ArrowWidth(length), v1.Perpendiculared());
				Vector2 c2 = end1.AddedToPoint(
					ArrowWidth(length), v1.PerpendicularedRight());

				Point tip = vm.ViewManCtoDC(epVM);
				Point corner1 = vm.ViewManCtoDC(c1);
				Point corner2 = vm.ViewManCtoDC(c2);

				Point[] points = new Point[3];
				points[0] = tip;
				points[1] = corner1;
				points[2] = corner2;

				//fill poly
				gr.FillPolygon(Brushes.Blue, points);

				//second arrow
				Vector2 end2 = spVM.AddedToPoint(
					ArrowLength(length), v1);
				c1 = end2.AddedToPoint(
					ArrowWidth(length), v1.PerpendicularedRight());
				c2 = end2.AddedToPoint(
					ArrowWidth(length), v1.Perpendiculared());

				points[0] = vm.ViewManCtoDC(spVM);
				points[1] = vm.ViewManCtoDC(c1);
				points[2] = vm.ViewManCtoDC(c2);

				//fill poly
				gr.FillPolygon(Brushes.Blue, points);

				Vector2 p5 = vm.WorldCtoViewManC(point);
				Vector2 p6 = vm.WorldCtoViewManC(curPos);

				//midpoint of p5 and p6
				Vector2 dp = p5.MidPoint(p6);

				StringFormat sf = new
					StringFormat(StringFormat.GenericTypographic);
				sf.Alignment = StringAlignment.Center;

				//show distance
				double d = point.GetDistanceTo(curPos);
				string label = string.Format("CyCore_10262",
					d, "CyCore_10263");

				Unit unit = Application.Settings.Unit.Units[1];
				if (unit != null)
				{
					label = unit.FormatValue(d, true);
				}
				Point ctr = vm.ViewManCtoDC(dp);
				Matrix m = new Matrix();
				PointF pF = new PointF(ctr.X, ctr.Y);
				// The label is rotated around its centre to follow the line; the angle is turned
				// negative because screen y points down.
				m.RotateAt((float) Util.RadiansToDegrees(2*Math.PI -
					end.Angle), pF);
				m.Translate(x, y, MatrixOrder.Append);
				gr.Transform = m;
				m.Dispose();

				// The same centre point is used with far and near alignment, so the distance sits
				// above the line and the angle below.
				sf.LineAlignment = StringAlignment.Far;

				gr.DrawString(label, font, Brushes.Black, ctr.X, ctr.Y, sf);

				//show angle in grad
				p5 = vm.WorldCtoViewManC(point);
				p6 = vm.WorldCtoViewManC(curPos);

				//midpoint of p5 and p6
				dp = p5.MidPoint(p6);

				// The angle is shown in degrees; the length unit does not apply to it.
				d = Util.RadiansToDegrees(end.Angle);
				label = string.Format("CyCore_10266",
					d, "CyCore_10267");

				ctr = vm.ViewManCtoDC(dp);

				sf.LineAlignment = StringAlignment.Near;

				gr.DrawString(label, font, Brushes.Black, ctr.X, ctr.Y, sf);
				sf.Dispose();
			}
			finally
			{
				gr.Restore(gs);
				if (transform != null)
				{
					transform.Dispose();
				}
			}
		}
	}
}
