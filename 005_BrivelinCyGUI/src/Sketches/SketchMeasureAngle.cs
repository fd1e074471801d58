using System;
using System.Drawing;
using System.Drawing.Drawing2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Sketches
{
	public class SketchMeasureAngle : SketchMeasureLength
	{
		private readonly Vector2 position;
		private double angleDegrees;
		private double rotation;
		private readonly Unit unit;
		private int lineLength = 20;

		private Vector2 offset = new Vector2();

		/// <summary>
		/// The angle is taken in radians and stored in angleDegrees as degrees.
		/// </summary>
		public SketchMeasureAngle(ISketchDynamic parentSketch, Vector2 position, double angle) : base(parentSketch)
		{
			angleDegrees = Util.RadiansToDegrees(angle);
			this.position = (Vector2)position.Clone();

			lineProps.LineColor = Color.Red;
			this.brush = Brushes.Black;

			unit = (Unit)GlobalConfig.Units[2].Clone();
		}

		public override object Clone()
		{
			// The constructor converts angleDegrees again as if it were radians. CopyValues then overwrites
			// angleDegrees with the stored degrees, so the clone ends with the same angle.
			SketchMeasureAngle clone = new SketchMeasureAngle(parent, position, angleDegrees);
			CopyValues(clone);

			return clone;
		}

		public override void Draw(Graphics g, SketchTransformation trans)
		{
			Pen p = new Pen(lineProps.LineColor);
			lineProps.SetPenStyle(p);

			Point point0 = trans.ViewManCtoDC(position);

			// Offset shifts the whole dimension in device pixels after the model-to-device
			// mapping.
			point0.X += Util.RoundToInt(offset.x);
			point0.Y += Util.RoundToInt(offset.y);

			Point point1 = new Point(point0.X + lineLength, point0.Y);
			Vector2 arcEnd = new Vector2(point1.X, point1.Y);
			Vector2 arcStart = arcEnd;
			Vector2 arcCenter = new Vector2(point0.X, point0.Y);
			// Left opens the angle one way, any other direction opens it the other way, so the
			// second arm flips to the opposite side of the horizontal first arm.
			switch (direction)
			{
				case MoveDirection.Left:
					arcStart.Rotate(arcCenter, Util.DegreesToRadians(angleDegrees));
					break;
				default:
					arcStart.Rotate(arcCenter, Util.DegreesToRadians(-angleDegrees));
					break;
			}

			line = new Line2(position, arcStart);

			Point point3 = new Point(Util.RoundToInt(arcStart.x), Util.RoundToInt(arcStart.y));

			// The current transform is saved here and put back once the arms and arc are drawn, so
			// the label and later items are unaffected.
			Matrix m = g.Transform;

			Matrix my = new Matrix();
			// Rotates about point0: move to the origin, rotate by rotation degrees, move back. The
			// matrix replaces g.Transform rather than combining with it.
			my.Translate(-point0.X, -point0.Y, MatrixOrder.Append);
			my.Rotate((float)rotation, MatrixOrder.Append);
			my.Translate(point0.X, point0.Y, MatrixOrder.Append);

			g.Transform = my;

			g.DrawLine(p, point0, point1);
			g.DrawLine(p, point0, point3);

			// draw arc

			int arcSize = Util.RoundToInt(lineLength * 0.8);

			// define bounding rect for Ellipse
			int x = point0.X - arcSize;
			int y = point0.Y - arcSize;

			int sign = 1;
			if (angleDegrees < 0)
			{
				sign = -1;
			}

			if (direction == MoveDirection.Left)
			{
				// GDI+ arc angles are in degrees, clockwise from the x axis. The start is offset
				// by 10 and the sweep grows by 15 so the arc overshoots both arms. With angleDegrees 45 in
				// the default direction: start -55, sweep 60. The arc radius is 0.8 × lineLength,
				// 16 for the default 20.
				g.DrawArc(p, x, y, arcSize * 2, arcSize * 2, (int)angleDegrees - 10 * -sign, -(int)angleDegrees + 15 * -sign);
			}
			else
			{
				g.DrawArc(p, x, y, arcSize * 2, arcSize * 2, 0 - (int)angleDegrees - 10 * sign, (int)angleDegrees + 15 * sign);
			}

			g.Transform = m;
			m.Dispose();
			my.Dispose();



			// draw text label

			double tAngle = Math.Abs(Util.Round(angleDegrees, unit.PresentationDescription.DecimalPlaces));

			String text;
			// In radians mode the raw signed angleDegrees is converted. Degrees mode shows the absolute
			// rounded value.
			if (unit.PresentationDescription.Name == Constants.DEGREES_RADIANS)
			{
				tAngle = Util.Round(Util.DegreesToRadians(angleDegrees), unit.PresentationDescription.DecimalPlaces);
				text = tAngle.ToString() + " rad"; // radians
			}
			else
			{
				text = tAngle.ToString() + "°"; // degrees
			}

			SizeF textSize = g.MeasureString(text, font);

			// The label is laid out from the arms rotated the same way as the drawing, because
			// g.Transform is already restored at this point.
			Line2 lineQ1 = new Line2(
				new Vector2(point0.X, point0.Y),
				new Vector2(point1.X, point1.Y));
			lineQ1.Rotate(new Vector2(point0.X, point0.Y), Util.DegreesToRadians(rotation));
			Line2 lineQ2 = new Line2(
				new Vector2(point0.X, point0.Y),
				new Vector2(point3.X, point3.Y));
			lineQ2.Rotate(new Vector2(point0.X, point0.Y), Util.DegreesToRadians(rotation));

			Vector2 pTextPos = new Vector2();
			if (lineQ1.p1.x > lineQ1.p2.x)
			{
				// The label is placed left of the rotated first arm and clamped so it never starts
				// at a negative x.
				if ((pTextPos.x = lineQ1.p2.x - Util.RoundToInt(textSize.Width) - 5 - distance) < 0) pTextPos.x = 0;
			}
			else
			{
				if (MoveDirection.Left == direction)
				{
					pTextPos.x = point0.X - lineLength - textSize.Width;
					if (lineQ2.p2.x < lineQ2.p1.x)
					{
						pTextPos.x -= distance;
					}
				}
				else
				{
					pTextPos.x = point0.X + lineLength; // default end of labels line
				}

				if (lineQ2.p2.x > lineQ2.p1.x)
				{
					pTextPos.x += distance; // move to right side of line
				}
			}

			// The label is centred vertically on the midpoint of the chord between the two arm
			// ends, rotated like the drawing.
			lineQ1 = new Line2(
				new Vector2(point1.X, point1.Y),
				new Vector2(point3.X, point3.Y));
			lineQ1.Rotate(new Vector2(point0.X, point0.Y), Util.DegreesToRadians(rotation));
			lineQ1.Extend(0, -lineQ1.Length / 2);
			int iy = Util.RoundToInt(lineQ1.p2.y);

			pTextPos.y = iy - Util.RoundToInt(textSize.Height / 2);

			if (selected)
			{
				g.DrawString(text, font, Brushes.Red, (int)pTextPos.x, (int)pTextPos.y);
			}
			else
			{
				g.DrawString(text, font, brush, (int)pTextPos.x, (int)pTextPos.y);
			}

			// The selection area is the label rectangle, widened by 5 px, rebuilt on every Draw.
			selectPoly.Points.Clear();

			int p4 = selectPoly.Points.Add(new Vector2(pTextPos.x, pTextPos.y));
			int p5 = selectPoly.Points.Add(new Vector2(pTextPos.x + textSize.Width + 5, pTextPos.y));
			int p6 = selectPoly.Points.Add(new Vector2(selectPoly.Points[1].x, pTextPos.y + textSize.Height));
			int p7 = selectPoly.Points.Add(new Vector2(selectPoly.Points[0].x, selectPoly.Points[2].y));

			p.Dispose();
		}

		#region Clone values

		protected override void CopyValues(SketchPrimitive clone)
		{
			base.CopyValues(clone);

			SketchMeasureAngle c = clone as SketchMeasureAngle;

			if (c == null)
			{
				return;
			}

			c.angleDegrees = angleDegrees;
			c.rotation = rotation;
			c.lineLength = lineLength;
		}
		#endregion

		public int LineLength
		{
			get { return lineLength; }
			set { lineLength = value; }
		}
		public double Rotation
		{
			get { return rotation; }
			set { rotation = value; }
		}

		public AngleAlignment Alignment
		{
			set
			{
				// Alignment is read as an angle in degrees through its enum value and replaces any
				// Rotation set before.
				rotation = (int)value;
			}
		}

		public Vector2 Offset
		{
			get { return offset; }
			set { offset = value; }
		}
	}
}
