using System;
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Примитив эскиза.
	/// </summary> 
	public abstract class SketchPrimitive:ICloneable, IDisposable
	{
		#region поля
        private bool disposed = false;
		
		/// <summary>
		/// Всплывающая подсказка.
		/// </summary> 
		private string toolTip;

		/// <summary>
		/// Ссылка на родительский эскиз.
		/// </summary> 
		protected ISketchDynamic parent = null;

		/// <summary>
		/// Свойства линии.
		/// </summary> 
		protected LineProperties lineProps = null;

		/// <summary>
		/// Выбран.
		/// </summary> 
		protected bool selected = false;

		/// <summary>
		/// Трансформация.
		/// </summary> 
		protected SketchTransformation transformation = new SketchTransformation();

		/// <summary>
		/// Элемент.
		/// </summary>
		private int elementID = -1;

		#endregion

		#region поля выделения

		/// <summary>
		/// Примитив можно выделять.
		/// </summary>
		protected bool selectable = true;

		/// <summary>
		/// Полигон, выделяющий объект
		/// </summary>
		protected Poly2 selectPoly = new Poly2(4, true);

		#endregion

		/// <summary>
		/// Конструктор.
		/// </summary> 
		/// <param name="parentSketch">Ссылка на родительский эскиз.</param>
		public SketchPrimitive(ISketchDynamic parentSketch)
		{
			this.parent = parentSketch;
			this.lineProps = new LineProperties();
		}

		/// <summary>
		/// Копировать объект.
		/// </summary>
		/// <returns>Клон.</returns>
		public abstract object Clone();

		/// <summary>
		/// Освободить управляемые и неуправляемые ресурсы компонента.
		/// </summary>
		/// <param name="disposing">
		/// Значение true позволяет освобождать и управляемые, и неуправляемые ресурсы. Значение false
		/// позволяет освобождать только неуправляемые ресурсы.
		/// </param>
        protected virtual void Dispose(bool disposing)
        {
            // Line properties are released once; later calls only set the flag again.
            if (!this.disposed)
            {
                if (disposing)
                {
                    if (this.lineProps != null)
                        this.lineProps.Dispose();
                }
            }

            this.disposed = true;
        }

        /// <summary>
        /// Освободить ресурсы.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
        }

		/// <summary>
		/// Получить габаритный прямоугольник объекта.
		/// </summary>
		/// <returns>Габаритный прямоугольник объекта.</returns>
		public virtual BBox2 GetBox()
		{
			return null;
		}

		/// <summary>
		/// Нарисовать объект на графической канве в указанной точке и с указанным масштабом.
		/// </summary>
		/// <param name="g">Графическая канва.</param>
		/// <param name="scaleFactor">Фактор зума.</param>
		/// <param name="pos">Позиция в графической канве.</param>
		public void DrawDetail(Graphics g, double scaleFactor, Vector2 pos)
		{
			// The stored transformation is copied so zooming for the detail view does not change
			// it.
			SketchTransformation tr = new SketchTransformation(this.transformation);
			tr.SetZoomFactor(pos, scaleFactor);
			Draw(g, tr);
		}
		
		/// <summary>
		/// Нарисовать объект.
		/// </summary> 
		/// <param name="g">Графическая канва.</param>
		/// <param name="trans">Трансформация.</param>
		public abstract void Draw(Graphics g, SketchTransformation trans);

		/// <summary>
		/// Скопировать внутренние значения.
		/// </summary>
		/// <param name="clone">Клонированный объект.</param>
		protected virtual void CopyValues(SketchPrimitive clone)

		{
			// Line properties and transformation are copied, not shared, so changing a clone does
			// not touch the source; parent is shared.
			clone.lineProps = (LineProperties)this.lineProps.Clone();
			clone.selected = this.selected;
			clone.transformation = new SketchTransformation(this.transformation);
		}

		#region Свойства

		/// <summary>
		/// Трансформация.
		/// </summary> 
		public SketchTransformation Transformation
		{
			get
			{
				return transformation;
			}
			set
			{
				transformation = value;
			}
		}

		/// <summary>
		/// Свойства линии.
		/// </summary> 
		public LineProperties LineProps
		{
			get
			{
				return lineProps;
			}
		}

		/// <summary>
		/// Выбран.
		/// </summary> 
		public bool Selected
		{
			get
			{
				return selected;
			}
			set
			{
				selected = value;
			}
		}

		/// <summary>
		/// Можно выделять.
		/// </summary>
		public bool Selectable
		{
			get
			{
				return selectable;
			}
			set
			{
				selectable = value;
			}
		}

		/// <summary>
		/// Выделяющий полигон.
		/// </summary>
		public Poly2 SelectPoly
		{
			get
			{
				return selectPoly;
			}
		}

		/// <summary>
		/// Всплывающая подсказка.
		/// </summary> 
		public string ToolTipText
		{
			get
			{
				return toolTip;
			}
			set
			{
				toolTip = value;
			}
		}

		/// <summary>
		/// Элемент.
		/// </summary>
		public int ElementID
		{
			get
			{
				return elementID;
			}
			set
			{
				elementID = value;
			}
		}
		#endregion
	}
}
