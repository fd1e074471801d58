/*
 * Draws a straight segment of a sketch in device coordinates and, on each Draw, rebuilds a thin
 * quadrilateral around it in selectPoly for hit testing. GetBox gives the segment's bounds, and
 * Clone copies the endpoints plus the shared primitive state.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Xml.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using System.Drawing.Drawing2D;

namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Draws a line on a sketch
	/// </summary>
	public class SketchLine : SketchPrimitive
	{
		protected DashStyle lineStyle = DashStyle.Solid;
		protected Line2 line = new Line2();
		/// <summary>
		/// Half-height in device pixels of the selection band built in Draw.
		/// </summary>
		private const int minLen = 3; // minimum selectable length
		protected Brush brush = Brushes.Black;
		protected Color lineColor = Color.Black;
		protected Color selectedColor = Color.Red;

		/// <summary>
		/// Takes the transformation from the parent's base sketch, so the line maps with the rest
		/// of that sketch.
		/// </summary>
		public SketchLine(ISketchDynamic parentSketch) : base(parentSketch)
		{
			transformation = parent.BaseSketch.Transformation;
		}

		/// <summary>
		/// Fills this primitive's own Line2 from line2 rather than keeping line2, so the field
		/// keeps its own instance.
		/// </summary>
		public SketchLine(ISketchDynamic parentSketch, Line2 line2) : this(parentSketch)
		{
			line.CopyValuesFrom(line2);
		}

		public override object Clone()
		{
			SketchLine clone = new SketchLine(parent, this.line);
			CopyValues(clone);

			return clone;
		}

		/// <summary>
		/// Logs and returns null when building the box fails, so callers must allow a null box.
		/// </summary>
		public override BBox2 GetBox()
		{
			try
			{
				return new BBox2(line.p1, line.p2);
			}
			catch (Exception ex)
			{
				Logging.Log(this, "SketchLines.GetSketchBox(): failed because: ", ex, LoggingType.Error);
				return null;
			}
		}

		public override void Draw(Graphics g, SketchTransformation trans)
		{
			// A selected line uses selectedColor; otherwise the colour comes from lineProps, and
			// the width is raised to at least 1.
			Pen pen = new Pen(selected ? selectedColor : lineProps.LineColor);
			pen.Width = Util.Max(1, lineProps.Width);

			lineProps.SetPenStyle(pen);

			Point[] points = new Point[2];

			points[0] = trans.ViewManCtoDC(line.p1);
			points[1] = trans.ViewManCtoDC(line.p2);

			g.DrawLine(pen, points[0], points[1]);

			// The band offsets each endpoint by minLen vertically: endpoints (10,20) and (50,20)
			// give (10,23), (50,23), (50,17), (10,17).
			selectPoly.Points.Clear();

			int p0 = selectPoly.Points.Add(new Vector2(points[0].X, points[0].Y + minLen));
			int p1 = selectPoly.Points.Add(new Vector2(points[1].X, points[1].Y + minLen));
			int p2 = selectPoly.Points.Add(new Vector2(points[1].X, points[1].Y - minLen));
			int p3 = selectPoly.Points.Add(new Vector2(points[0].X, points[0].Y - minLen));

			pen.Dispose();
		}

		public DashStyle LineStyle
		{
			set
			{
				lineStyle = value;
			}
			get
			{
				return lineStyle;
			}
		}

		public Color LineColor
		{
			set
			{
				lineColor = value;
			}
			get
			{
				return lineColor;
			}
		}

		public Color SelectedColor
		{
			get { return selectedColor; }
			set { selectedColor = value; }
		}

		/// <summary>
		/// Returns the live instance, so changes made through it move the drawn line.
		/// </summary>
		public Line2 Line
		{
			get
			{
				return line;
			}
		}
	}
}
