/*
 * Draws a height mark for a measured segment. With the detailed flag off it draws the inherited
 * length dimension. With the flag on it draws a short tick at the segment endpoint with the larger
 * y, a red triangle and the scaled length as text. Clone builds a new instance from the same line
 * and side, then CopyValues carries the flag and the base settings. Draw rebuilds the selection
 * polygon from the device points it draws each time.
 */
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Sketches
{
    /// <summary>
    /// Высота изображения.
    /// </summary>
    public class SketchMeasureHeight : SketchMeasureLength
    {
        #region Поля

        /// <summary>
        /// Сжать и свернуть размер до минимума.
        /// </summary>
        private bool detailed;

        #endregion

        #region Конструкторы

        /// <summary>
        /// Конструктор.
        /// </summary>
        /// <param name="parentSketch">Ссылка на родительский эскиз.</param>
        /// <param name="line2">Линия измерения.</param>
        /// <param name="direction">Сторона измерения.</param>
        public SketchMeasureHeight(ISketchDynamic parentSketch, Line2 line2, MoveDirection direction)
            : base(parentSketch)
        {
            // The base constructor called here sets neither the line nor the side, so both are set
            // here; distance keeps its default.
            this.line.CopyValuesFrom(line2);
            this.direction = direction;
        }

        #endregion

        /// <summary>
        /// Копировать объект.
        /// </summary>
        /// <returns>Клон.</returns>
        public override object Clone()
        {
            SketchMeasureHeight clone = new SketchMeasureHeight(this.parent, this.line, this.direction);
            CopyValues(clone);

            return clone;
        }

        /// <summary>
        /// Нарисовать объект.
        /// </summary>
        /// <param name="g">Графическая канва.</param>
        /// <param name="trans">Трансформация.</param>
        public override void Draw(Graphics g, SketchTransformation trans)
        {
            // With the flag off, the base dimension drawing and its selection polygon are used
            // unchanged.
            if (!this.detailed)
            {
                base.Draw(g, trans);
                return;
            }

            // The length is multiplied by the parent's unit factor and rounded to its decimal
            // places; the unit name is appended only when drawText is set.
            this.text = Util.Round(this.line.Length * this.parent.UnitFactor, this.parent.DecimalPlaces).ToString();
            if (this.drawText)
                this.text += Resx.GetMessage("#stx7334") + this.parent.UnitName;

            Pen pen = new Pen(this.lineProps.LineColor);
            this.lineProps.SetPenStyle(pen);

            // The side picks the sign; for example a direction that casts to -1 gives sign -10, so
            // the tick runs 20 pixels left of the endpoint.
            int sign = 10 * (int)this.direction;
            Vector2 top = this.line.p1.y > this.line.p2.y ? this.line.p1 : this.line.p2;
            Point pt1 = trans.ViewManCtoDC(top);
            Point pt2 = new Point(pt1.X + 2 * sign, pt1.Y);
            Point[] pts = new Point[3];

            g.DrawLine(pen, pt1, pt2);
            pts[0] = new Point(pt1.X + sign, pt1.Y);
            // The triangle's apex sits on the tick at pt1.X + sign, and its base lies 10 pixels
            // higher, spanning half a sign to either side.
            pts[1] = new Point(pts[0].X - (sign / 2), pt1.Y - 10);
            pts[2] = new Point(pts[0].X + (sign / 2), pt1.Y - 10);
            g.FillPolygon(Brushes.Red, pts);
            g.DrawPolygon(pen, pts);
            g.DrawLine(pen, pts[2], new Point(pts[2].X + sign, pts[2].Y));

            SizeF strSize = g.MeasureString(this.text, this.font);
            // The text sits just above the triangle's base; for a negative sign it is shifted left
            // by its width so it ends at the triangle's apex column.
            Point strPos = new Point(0, pts[1].Y - Util.RoundToInt(strSize.Height));
            if (sign < 0)
                strPos.X = pts[1].X - Util.RoundToInt(strSize.Width);
            else
                strPos.X = pts[1].X;
            g.DrawString(this.text, this.font, Brushes.Blue, strPos);

            // The selection box spans the tick horizontally and reaches up to the triangle's base,
            // with no rotation.
            this.selectPoly.Points.Clear();
            this.selectPoly.Points.Add(new Vector2(pt1.X, pt1.Y));
            this.selectPoly.Points.Add(new Vector2(pt2.X, pt2.Y));
            this.selectPoly.Points.Add(new Vector2(pt2.X, pts[2].Y));
            this.selectPoly.Points.Add(new Vector2(pt1.X, pts[2].Y));

            pen.Dispose();
        }

        /// <summary>
        /// Скопировать внутренние значения.
        /// </summary>
        /// <param name="clone">Клонированный объект.</param>
        protected override void CopyValues(SketchPrimitive clone)
        {
            base.CopyValues(clone);

            // The as-cast lets CopyValues accept any primitive and copy the flag only into height
            // marks.
            SketchMeasureHeight sketch = clone as SketchMeasureHeight;
            if (sketch != null)
                sketch.detailed = this.detailed;
        }

        #region Свойства

        /// <summary>
        /// Сжать и свернуть размер до минимума.
        /// </summary>
        public bool Detailed
        {
            get
            {
                return this.detailed;
            }

            set
            {
                this.detailed = value;
            }
        }

        #endregion
    }
}
