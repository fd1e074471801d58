/*
 * Draws a rubber-band rectangle cursor for a section tool. Two fixed corners are converted to
 * device pixels and shifted by the pointer position plus the tool's toggle offset. The result is
 * outlined in black with an optional dark gray band. On 2D view maps, drawing and erasing happen
 * only in the tool's start view map. On 3D view maps, erasing is left to the base cursor.
 */
namespace Brivelin.CyCore.Sections
{
	using System;
	using System.Drawing;
	using A;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Cursors;
	using Brivelin.CyCore.Tools;
	using Brivelin.CyMath;
	using Brivelin.PrilaZo;


	internal class SectionRectangleCursor : Brivelin.CyCore.Cursors.Cursor
	{
		#region members
		private const int SECTION_IMAGE_WIDTH  = 4;
		private const int SECTION_IMAGE_HEIGHT = 4;
		private Vector2 lhsPoint;
		private Vector2 rhsPoint;
		private bool drawInnerFill = true;
		#endregion


		public SectionRectangleCursor(Tool tool, Vector2 lhsPoint, Vector2 rhsPoint) : base(tool)
		{
			// Both corners are required because every Draw converts them.
			if ((lhsPoint == null) || (rhsPoint == null))
			{
				throw new BaseArgumentNullException(UA.L(16335));
			}

			this.lhsPoint = lhsPoint;
			this.rhsPoint = rhsPoint;
		}


		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			Brivelin.CyCore.ViewMap2D viewMap2D = viewMap as Brivelin.CyCore.ViewMap2D;
			if (viewMap2D != null)
			{
				// Only the view where the tool started gets the outline.
				if (viewMap != this.tool.StartViewMap)
				{
					return;
				}

				Point point2 = viewMap2D.ViewManCtoDC(this.lhsPoint);
				Point point3 = viewMap2D.ViewManCtoDC(this.rhsPoint);
				// This turns a world vector into a pixel displacement by subtracting the origin's
				// device position. For example, if the origin maps to (100,100) and point plus
				// offset maps to (130,90), the shift is (30,-10).
				Size size = new Size(viewMap2D.WCtoDC(point + this.tool.ToggleOffset) - new Size(viewMap2D.WCtoDC(new Vector3(0, 0, 0))));
				Point point4 = point2 + size;
				Point point5 = point3 + size;

				// A zero pen width draws one-pixel lines.
				using (Pen pen = new Pen(Color.Black, 0f))
				{
					if (this.drawInnerFill)
					{
						// Fill cursor here
						Brush gray = Brushes.DarkGray;
						// With corners point4=(10,50) and point5=(60,20), the first band covers x
						// 14 to 64, y 50 to 54. The second covers x 60 to 64, y 24 to 54. Together
						// they make a 4-pixel band offset along the bottom and right edges.
						graphics.FillRectangle(gray, point4.X + 4, point4.Y, point5.X - point4.X, 4);
						graphics.FillRectangle(gray, point5.X, point5.Y + 4, 4, point4.Y - point5.Y);
					}
					
					// The four lines are the rectangle's edges at y point4.Y, x point5.X, y
					// point5.Y and x point4.X.
					graphics.DrawLine(pen, new Point(point4.X, point4.Y), new Point(point5.X, point4.Y));
					graphics.DrawLine(pen, new Point(point5.X, point4.Y), new Point(point5.X, point5.Y));
					graphics.DrawLine(pen, new Point(point5.X, point5.Y), new Point(point4.X, point5.Y));
					graphics.DrawLine(pen, new Point(point4.X, point5.Y), new Point(point4.X, point4.Y));
				}
			}
		}

		public override void Replace(Graphics graphics, Brivelin.CyCore.IViewMapGeo viewMap)
		{
			// 3D view maps are always erased through the base, while 2D view maps are erased only
			// in the start view map.
			if (viewMap is Brivelin.CyCore.ViewMap3D)
			{
				base.Replace(graphics, viewMap);
			}
			else if (viewMap is Brivelin.CyCore.ViewMap2D)
			{
				if (viewMap == this.tool.StartViewMap)
				{
					base.Replace(graphics, viewMap);
				}
			}
		}
	}
}
