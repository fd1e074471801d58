using System;
using System.Drawing;
using System.Drawing.Drawing2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyGUI.Drawing;

using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Многоугольник.
	/// </summary> 
	public class SketchPolygon : SketchPrimitive
	{
		#region поля

		/// <summary>
		/// Полигон объекта.
		/// </summary> 
		private Poly3 polygon;
		
		/// <summary>
		/// Заполнитель объекта.
		/// </summary> 
		private readonly FillProperties filling = new FillProperties(FillStyle.Hatch, Color.Black);

        /// <summary>
        /// Замостить изображения вертикально или горизонтально от точки левого верхнего угла.
        /// </summary>
        private bool tiled = false;

		private readonly Vector2 min = new Vector2();
		
		private readonly Vector2 max = new Vector2();

		private bool disposed;
		#endregion

		/// <summary>
		/// Конструктор.
		/// </summary> 
		/// <param name="parentSketch">Ссылка на родительский эскиз.</param>
		/// <param name="poly2">Полигон объекта.</param>
		public SketchPolygon(ISketchDynamic parentSketch, Poly2 poly2) : base(parentSketch)
		{
			// A 2D polygon is kept as 3D with z 0; the bounds are computed at once for
			// SetTransformation.
			this.polygon = new Poly3(poly2, 0);
			Compute();
		}

		/// <summary>
		/// Конструктор.
		/// </summary> 
		/// <param name="parentSketch">Ссылка на родительский эскиз.</param>
		/// <param name="poly3">Полигон объекта.</param>
		public SketchPolygon(ISketchDynamic parentSketch, Poly3 poly3) : base(parentSketch)
		{
			// The given polygon is cloned so later changes by the caller do not move this shape.
			this.polygon = (Poly3)poly3.Clone();
			Compute();
		}
       
		/// <summary>
		/// Копировать объект.
		/// </summary>
		/// <returns>Клон.</returns>
		public override object Clone()
		{
			SketchPolygon clone = new SketchPolygon(parent, polygon);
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
				if (!this.disposed)
				{
                    if (disposing)
                    {
                        if (filling != null)
                            filling.Dispose();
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
				BBox3 bbox3 = this.polygon.GetBBox();
				return new BBox2(bbox3.min.x, bbox3.min.y, bbox3.max.x, bbox3.max.y);
			}
			catch (Exception ex)
			{
				Logging.Log(this, Resx.GetMessage("#stx7337"), ex, LoggingType.Debug);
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
			Point[] pts = new Point[polygon.PointCount];
			for (int a = 0; a < polygon.Points.Count; a++)
			    pts[a] = trans.ViewManCtoDC(new Vector2(polygon.Points[a]));

			Pen pen = new Pen(this.selected ? Color.Red : lineProps.LineColor);
			lineProps.SetPenStyle(pen);

		    // The brush is built for the device bounds of the polygon and disposed at the end of
		    // Draw.
		    Brush brush = filling.CreateBrush(DrawUtil.ComputeBounds(pts));

		    if (filling.Image != null)
			{
			    // The first point starts the path and the others are line points, so the clip path
			    // is one closed outline through the device points.
			    byte[] flags = new byte[polygon.PointCount];
			    flags[0] = 0;

			    for (int a = 1; a < flags.Length; a++)
			        flags[a] = 1;

			    GraphicsState state = g.Save();

			    GraphicsPath path = new GraphicsPath(pts, flags);
			    g.SetClip(path);

			    Poly2 poly = new Poly2();
			    foreach (Point point in pts)
			        poly.Points.Add(new Vector2(point.X, point.Y));

			    BBox2 bbox = poly.GetBBox();
			    // Images start one pixel inside the bounding box and repeat across by image width;
			    // without tiling only the top row is drawn.
			    int x = (int)bbox.min.x + 1;
                while (x < bbox.max.x)
			    {
			        float y = (int)bbox.min.y + 1;
                    g.DrawImage(filling.Image, new Point(x, (int)y));
                    if (tiled)
			            while (y < bbox.max.y)
			            {
			                // The first image of each column is drawn before the loop, so the loop
			                // starts with a second draw at the same place.
			                if (y != 0)
			                    g.DrawImage(filling.Image, new Point(x,(int)y));
			                y += filling.Image.Height;
			            }
                    else
                        break;
			        x += filling.Image.Width;
			    }

			    // Restoring the saved state removes the clip so the outline and later elements are
			    // not cut off.
			    g.Restore(state);
			    path.Dispose();
			}
            else 
			    g.FillPolygon(brush, pts);
			
            g.DrawPolygon(pen, pts);

		    this.selectPoly.Points.Clear();
            for (int a = 0; a < pts.Length; a++)
		        this.selectPoly.Points.Add(new Vector2(pts[a].X, pts[a].Y));

			pen.Dispose();						
            if (brush != null)
                brush.Dispose();
		}

		/// <summary>
		/// Скопировать внутренние значения.
		/// </summary>
		/// <param name="clone">Клонированный объект.</param>
		protected override void CopyValues(SketchPrimitive clone)
		{
			base.CopyValues(clone);

			SketchPolygon sketch = clone as SketchPolygon;
			if (sketch != null)
			{
				// Only filling is copied; the tiled flag stays false on clones.
				sketch.filling.CopyValuesFrom(filling);
			}
		}

		/// <summary>
		/// Задать мировые координаты в мировые экранные.
		/// </summary>
		/// <param name="size">Размер отображаемой графической области.</param>		
		/// <returns>Трансформация.</returns>
		public SketchTransformation SetTransformation(Size size)
		{
			return SetTransformation(size, false);
		}
		
		/// <summary>
		/// Задать мировые координаты в мировые экранные.
		/// </summary>
		/// <param name="size">Размер отображаемой графической области.</param>
		/// <param name="distorted">Искажение изображения.</param>
		/// <returns>Трансформация.</returns>
		public SketchTransformation SetTransformation(Size size, bool distorted)
		{
			Compute();
			int w = size.Width;
			int h = size.Height;
			// The stored transformation maps the polygon's extent onto a w × h area starting at
			// the origin.
			return this.transformation = new SketchTransformation(new Rectangle(0, 0, w, h), min, max, distorted);
		}

		/// <summary>
		/// Вычислить минимальные и максимальные размеры.
		/// </summary>
		private void Compute()
		{
			// Bounds start at ±1e99 so the first point sets them; with no points min stays above
			// max.
			min.SetValues(1.0E99, 1.0E99);
			max.SetValues(-1.0E99, -1.0E99);

			for (int a = 0; a < polygon.PointCount; a++)
			{
				min.x = Util.Min(min.x, polygon.Points[a].x);
				min.y = Util.Min(min.y, polygon.Points[a].y);
				
				max.x = Util.Max(max.x, polygon.Points[a].x);
				max.y = Util.Max(max.y, polygon.Points[a].y);
			}
		}

		#region свойства
		/// <summary>
		/// Заполнитель объекта.
		/// </summary> 
		public FillProperties Filling
		{
			get
			{
				return this.filling;
			}
		}

		/// <summary>
		/// Полигон объекта.
		/// </summary>
		public Poly2 Polygon
		{
			get
			{
                return new Poly2(this.polygon);
			}
			set
			{
				this.polygon = new Poly3(value, 0);
				// Only the base sketch resets the view transformation when its polygon changes;
				// other polygons only change their shape.
				if (parent.BaseSketch == this)
				{
					SketchTransformation trans = SetTransformation(this.parent.VirtualSize);
				}
			}
		}

		/// <summary>
		/// Полигон объекта.
		/// </summary>
		public Poly3 Polygon3
		{
			get
			{
				return this.polygon;
			}
			set
			{
				this.polygon = value;
				if (this.parent.BaseSketch == this)
				{
					SketchTransformation trans = this.SetTransformation(this.parent.VirtualSize);
				}
			}
		}
        
        /// <summary>
        /// Замостить изображения вертикально или горизонтально от точки левого верхнего угла.
        /// </summary>
        public bool ImageTiled
        {
            get
            {
                return this.tiled;
            }
            set
            {
                this.tiled = value;
            }
        }

		#endregion
	}
}
