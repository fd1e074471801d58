using System;
using System.Drawing;
using System.Drawing.Drawing2D;

using Brivelin.PrilaZo;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyGUI.Drawing;


namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Линия измерений.
	/// </summary> 
	public class SketchMeasureLength : SketchPrimitive
	{
		#region Поля

		/// <summary>
		/// Объект линии измерений
		/// </summary> 
		protected Line2 line = new Line2();

		/// <summary>
		/// Расстояние от прямой измеряемой линии.
		/// </summary> 
		protected int distance;

		/// <summary>
		/// Шрифт измеренного значения.
		/// </summary> 
		protected Font font = new Font(FontFamily.GenericSansSerif, 7.0f);
        
		/// <summary>
		/// Кисть измеренного значения.
		/// </summary> 
		protected Brush brush = Brushes.Black;

        /// <summary>
        /// Длина вертикальной линии граничного отрезка.
        /// </summary>
		private int borderLength = 5;
	    
        /// <summary>
        /// Изменять размеры текста по масштабу.
        /// </summary> 
		protected bool resizeText = true;

        /// <summary>
        /// Изменять дистанцию по масштабу.
        /// </summary> 
		protected bool adjustDistance = true;
		
        /// <summary>
        /// Сторона размещения измерения.
        /// </summary> 
		protected MoveDirection direction = MoveDirection.Right;

        /// <summary>
        /// Нарисованный текст.
        /// </summary>
        protected string text = string.Empty;
        
        /// <summary>
        /// Разрешать рисовать текст отрезка.
        /// </summary>
		protected bool drawText = true;

        /// <summary>
        /// Разрешено рисовать надпись в виде параллелограмма.
        /// </summary>
		private bool drawLabel = true;

		#endregion

        private bool disposed = false;

        /// <summary>
        /// This constructor leaves distance at zero and direction at Right; the derived height
        /// marker sets the line and side itself.
        /// </summary>
        public SketchMeasureLength(ISketchDynamic parentSketch)
            : base(parentSketch)
        {
            this.transformation = parent.BaseSketch.Transformation;
        }

		/// <summary>
		/// Конструктор.
		/// </summary> 
		/// <param name="parentSketch">Ссылка на родительский эскиз.</param>
		/// <param name="line2">Линия измерений.</param>
		/// <param name="distance">Расстояние до линии.</param>
		public SketchMeasureLength(ISketchDynamic parentSketch, Line2 line2, int distance) : base (parentSketch)
		{
			this.line.CopyValuesFrom(line2);
			// A negative distance only chooses the left side; the stored distance is always
			// non-negative.
			if (distance < 0)
				this.direction = MoveDirection.Left;
			this.distance = Math.Abs(distance);
			this.transformation = parent.BaseSketch.Transformation;
		}

		/// <summary>
		/// Конструктор.
		/// </summary> 
		/// <param name="parentSketch">Ссылка на родительский эскиз.</param>
		/// <param name="line2">Линия измерений.</param>
		/// <param name="distance">Расстояние до линии.</param>
		public SketchMeasureLength(ISketchDynamic parentSketch, Line2 line2, double distance) : base(parentSketch)
		{
			this.line.CopyValuesFrom(line2);
			if (distance < 0d)
				this.direction = MoveDirection.Left;
			// Here the distance is given in model units and turned into pixels with the base
			// sketch scale, e.g. 2.5 at ScaleX 4 gives 10.
			this.distance = Util.RoundToInt(Math.Abs(distance) * parentSketch.BaseSketch.Transformation.ScaleX);
			this.transformation = parent.BaseSketch.Transformation;
		}

		/// <summary>
		/// Копировать объект.
		/// </summary>
		/// <returns>Клон.</returns>
		public override object Clone()
		{
			// The distance is already in pixels and non-negative, so the int constructor is used
			// and the side is copied back in CopyValues.
			SketchMeasureLength clone = new SketchMeasureLength(this.parent, this.line, this.distance);
			CopyValues(clone);
			return clone;
		}

		/// <summary>
		/// Освободить управляемые и неуправляемые ресурсы компонента.
		/// </summary>
		/// <param name="disposing">
		/// Значение true позволяет освобождать и управляемые, и неуправляемые ресурсы. Значение false
		/// позволяет освобождать только неуправляемые ресурсы.
		/// </param>
		protected override void Dispose(bool disposing)
		{
			try
			{
				// The flag keeps the font from being disposed twice; the base class dispose still
				// runs in finally on every call.
				if (!this.disposed)
				{
					if (disposing)
					{
						if (font != null)
							font.Dispose();
					}
				}

				this.disposed = true;
			}
			finally
			{
				// Освобождаем неуправляемые ресурсы
				base.Dispose(disposing);
			}
		}


		/// <summary>
		/// Получить габаритный прямоугольник объекта.
		/// </summary>
		/// <returns> Габаритный прямоугольник объекта. </returns>
		public override BBox2 GetBox()
		{
			try
			{
				return new BBox2(line.p1, line.p2);
			}
			catch (Exception ex)
			{
				Logging.Log(this, Resx.GetMessage("#stx7296"), ex, LoggingType.Debug);
				return null;
			}
		}

		/// <summary>
		/// Нарисовать объект.
		/// </summary> 
		/// <param name="g">Графическая канва.</param>
		/// <param name="trans">Трансформация.</param>
		public override void Draw(Graphics g, SketchTransformation trans)
		{
			// A zero-length line is skipped, which also keeps the slope and angle calculations
			// below from dividing by zero.
			if (Util.NearZero(line.Length))
				return;

		    Pen pen = new Pen(this.selected ? Color.Red : lineProps.LineColor);
			lineProps.SetPenStyle(pen);
			Point[] ptSide = new Point[2];
            Point[] pt1 = new Point[2];
			Point[] pt2 = new Point[2];

			// The offset grows with zoom relative to the transformation captured at construction,
			// but never shrinks below the stored distance.
			double tmpDistance = this.distance;
			if (this.adjustDistance)
				tmpDistance *= (trans.ScaleX / this.transformation.ScaleX);

			if (tmpDistance < this.distance)
				tmpDistance = this.distance;

		    // The direction (±1) turns the offset into a signed pixel shift above or below the
		    // measured line.
		    int dst = Util.RoundToInt(tmpDistance*(int) direction);
		    
            ptSide[0] = trans.ViewManCtoDC(line.p1);
			ptSide[1] = trans.ViewManCtoDC(line.p2);			

			// The font is scaled the same way as the distance and is never smaller than the base
			// size; the new font must be disposed after use.
			float fs = font.Size;
			if (resizeText)
				fs *= (float)(trans.ScaleX / this.transformation.ScaleX); 
			if (fs < font.Size) fs = font.Size;

			text = Util.Round(line.Length * this.parent.UnitFactor, this.parent.DecimalPlaces).ToString();
			if (drawText)
				text += Resx.GetMessage("#stx7334") + this.parent.UnitName;
			
            Font newFont = new Font(font.FontFamily, fs);
			SizeF textSize = g.MeasureString(text, newFont);

			// The dimension is first laid out horizontally with the line's full length, then
			// rotated into place with the transform below.
			ptSide[1].X = (int)(ptSide[0].X + line.Length*trans.ScaleX);
			ptSide[1].X = (int)(ptSide[0].X + line.Length*trans.ScaleX);
		    ptSide[0].Y += dst;
			ptSide[1].Y = ptSide[0].Y;
			double a = (line.p2.y - line.p1.y)/(line.p2.x - line.p1.x);
			double k1 = Util.Abs(line.p2.x - line.p1.x);
			double k2 = Util.Abs(line.p2.y - line.p1.y);
			double k3 = Util.Sqrt(k1*k1 + k2*k2);

			// The angle comes from the arcsine of the horizontal part over the length; e.g. a
			// 3-4-5 line gives asin(0.6) ≈ 36.87°, so 306.87° for a positive slope.
			double k4 = Util.ASin(k1/k3);
			double angle = 270.0 + k4*180.0/Math.PI;
			if (a < 0.0)
				angle = 90.0 - k4*180.0/Math.PI;

			// Lines drawn right to left are turned by a half circle so the layout starts at p1;
			// the angle is then kept in the 0–360 range.
			if (line.p1.x > line.p2.x)
				angle += 180;
			if (angle >= 360.0)
				angle -= 360.0;

			pt1[0] = new Point(ptSide[0].X, ptSide[0].Y + borderLength);
			pt1[1] = new Point(ptSide[0].X, ptSide[0].Y - borderLength);

			pt2[0] = new Point(ptSide[1].X, ptSide[1].Y + borderLength);
			pt2[1] = new Point(ptSide[1].X, ptSide[1].Y - borderLength);

			int tx = Util.Abs(ptSide[0].X - ptSide[1].X) / 2 - (int)textSize.Width / 2;
			tx += (ptSide[0].X > ptSide[1].X) ? ptSide[1].X : ptSide[0].X;
			int ty;

		    double textAngle = angle;
            // For angles between 90 and 270 the text would be upside down, so it is turned by 180°
            // and moved below the line.
            if (angle < 270 && angle > 90)
			{
                ty = (int)(pt1[1].Y + 2 + textSize.Height);
				textAngle -= 180;
			}
			else
				ty = (int)(pt1[1].Y - 2 - textSize.Height);
			
			Matrix oldTransform = g.Transform;
            Matrix transform = new Matrix();
			// The rotation is about the line's start point without the offset, so the offset line
			// turns together with the measured line.
			transform.Translate(-ptSide[0].X, (float)(-(ptSide[0].Y - dst)), MatrixOrder.Append);
			transform.Rotate((float)angle, MatrixOrder.Append);
            transform.Translate(ptSide[0].X, (float)(ptSide[0].Y - dst), MatrixOrder.Append);
			g.Transform = transform;

            Vector2 startPoint;

			// When the line is shorter than 5 pixels there is no room between the ticks, so arrows
			// are drawn outside pointing in with 10-pixel leaders.
			if (Util.Abs(ptSide[0].X - ptSide[1].X) < 5)
			{
                Point ptLeft = new Point(ptSide[0].X - 10, ptSide[0].Y);
                Point ptRight = new Point(ptSide[1].X + 10, ptSide[0].Y);

                Point[] a1 = new Point[3];
                a1[0] = new Point(ptSide[0].X - 3, ptSide[0].Y + 3);
                a1[1] = new Point(ptSide[0].X - 3, ptSide[0].Y - 3);
                a1[2] = ptSide[0];

				g.FillPolygon(pen.Brush, a1);
                g.DrawPolygon(pen, a1);
				
                Point[] a2 = new Point[3];
				a2[0] = new Point(ptSide[1].X + 3, ptSide[0].Y + 3);
                a2[1] = new Point(ptSide[1].X + 3, ptSide[0].Y - 3);
                a2[2] = ptSide[1];


				g.FillPolygon(pen.Brush, a2);
                g.DrawPolygon(pen, a2);

                g.DrawLine(pen, ptLeft, ptSide[0]);
                g.DrawLine(pen, ptSide[1], ptRight);
			}
			else
				g.DrawLine(pen, ptSide[0], ptSide[1]);

			g.DrawLine(pen, pt1[0], pt1[1]);
			g.DrawLine(pen, pt2[0], pt2[1]);
            startPoint = new Vector2(ptSide[0].X, ptSide[0].Y - dst);

            if (drawLabel)
            {
                
                double ty2 = ty + 0.5f*textSize.Height;

                // Text wider than the dimension is pushed one tick length away from the line so it
                // does not cover the ticks.
                if (textSize.Width > Util.Abs(ptSide[0].X - ptSide[1].X))
                    ty2 += (angle != textAngle) ? borderLength : -borderLength;

                Vector2 tdr = new Vector2((double)((angle != textAngle) ? tx + textSize.Width : tx), ty2);
                // The text anchor is rotated by hand into device space because its own transform
                // turns about the anchor only by textAngle.
                tdr.Rotate(startPoint, Util.DegreesToRadians(angle));
                tx = (int)tdr.x;
                ty = (int)tdr.y;

                transform.Dispose();
                transform = new Matrix();
                transform.Translate(-tx, -ty, MatrixOrder.Append);
                transform.Rotate((float)textAngle, MatrixOrder.Append);
                transform.Translate(tx, ty, MatrixOrder.Append);
                g.Transform = transform;

                if (selected)
                    g.DrawString(text, newFont, Brushes.Red, tx, ty);
                else
                    g.DrawString(text, newFont, this.brush, tx, ty);

                // The saved transform is restored on both branches so later drawing on the same
                // canvas is not rotated.
                g.Transform = oldTransform;
                newFont.Dispose();
                transform.Dispose();
                oldTransform.Dispose();
            }
            else
            {
                g.Transform = oldTransform;
                newFont.Dispose();
                transform.Dispose();
                oldTransform.Dispose();
            }

            // Выделяющий полигон для выделения
            this.selectPoly.Points.Clear();
		    // The selection box covers both ticks with 3 pixels spare and is rotated like the
		    // drawing, so clicks match what is shown.
		    this.selectPoly.Points.Add(new Vector2(pt1[0].X, pt1[0].Y + 3));
		    this.selectPoly.Points.Add(new Vector2(pt1[1].X, pt1[1].Y - 3));

            this.selectPoly.Points.Add(new Vector2(pt2[0].X, pt2[0].Y + 3));
		    this.selectPoly.Points.Add(new Vector2(pt2[1].X, pt2[1].Y - 3));

		    this.selectPoly.Rotate(startPoint, Util.DegreesToRadians(angle));

			pen.Dispose();
		}

		/// <summary>
		/// Скопировать внутренние значения.
		/// </summary>
		/// <param name="clone">Клонированный объект.</param>
		protected override void CopyValues(SketchPrimitive clone)
		{
			base.CopyValues(clone);

			SketchMeasureLength sketch = clone as SketchMeasureLength;
			if (sketch != null)
			{
			    sketch.borderLength = this.borderLength;
				sketch.resizeText = this.resizeText;
				sketch.adjustDistance = this.adjustDistance;
				sketch.direction = this.direction;
				sketch.drawText = this.drawText;
				sketch.drawLabel = this.drawLabel;
			}
		}

		/// <summary>
		/// Длина вертикальной линии граничного отрезка.
		/// </summary>
		public int BorderLength
		{
			get
			{
				return this.borderLength;
			}
			set
			{
				this.borderLength = value;
			}
		}

		/// <summary>
		/// Изменять размеры текста по масштабу.
		/// </summary>
		public bool ResizeText
		{
			get
			{
				return this.resizeText;
			}
			set
			{
				this.resizeText = value;
			}
		}

		/// <summary>
		/// Изменять дистанцию по масштабу.
		/// </summary>
		public bool AdjustDistance
		{
			get
			{
				return this.adjustDistance;
			}
			set
			{
				this.adjustDistance = value;
			}
		}

		/// <summary>
		/// Выводить текст отрезка.
		/// </summary>
		public bool DrawText
		{
		    get
		    {
		        return this.drawText;
		    }
		    set
		    {
		        this.drawText = value;
		    }
		}

	    /// <summary>
		/// Выводить параллелограмм с текстом по направлению отрезка.
		/// </summary>
		public bool DrawLabel
		{
			get
			{
				return this.drawLabel;
			}
			set
			{
				this.drawLabel = value;
			}
		}

		/// <summary>
		/// Сторона размещения измерений. 
		/// </summary> 
		public MoveDirection Direction
		{
			get
			{
				return this.direction;
			}
			set
			{
				this.direction = value;
			}
		}


	}
}
