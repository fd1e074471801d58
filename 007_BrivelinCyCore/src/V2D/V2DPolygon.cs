/*
 * Models a polygon of one or more 2D contours in the 2D view layer, with a fill and an edge line.
 * It reports bounds and edge segments, snaps and selects by nearest vertex or edge, converts
 * itself into a document line, polygon or multi-contour polygon, and paints itself through GDI+.
 * The public Draw and DrawSelected overrides swap the fill and line colors for highlight, pale or
 * selection colors, call the protected Draw, and then restore the colors. For a custom hatch fill,
 * CreateCutomHatchBrush builds a pen entry for each created hatch line and renders each design's
 * rotated parallel lines into a bitmap that covers the visible part of the bounding box. It
 * returns that bitmap as a TextureBrush, and DrawCutomHatch shifts the brush to the bitmap's
 * device position before filling.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Drawing.CustomHatches;
using Brivelin.CyCore.Graphics2D;

namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// Serialization pairs the info constructor with GetObjectData, so the keys "poly", "fillProps"
	/// and "lineProps" must match in both.
	/// </summary>
	[Serializable]
	public class V2DPolygon : V2DObject
	{
		/// <summary>
		/// Contours in view-manager coordinates; each contour is open or closed, and all drawing,
		/// snapping and conversion walk this list.
		/// </summary>
		protected Poly2Ex poly;
		/// <summary>
		/// Draw and DrawSelected change FillColor on this object for one call and put the old value
		/// back in a finally block.
		/// </summary>
		protected FillProperties fillProperties;
		protected LineProperties lineProperties;

		#region Constructors

		/// <summary>
		/// Wraps the single contour in a new Poly2Ex before storing it.
		/// </summary>
		public V2DPolygon(Poly2 poly, FillProperties fillProperties, LineProperties lineProperties,
			V2DObjectBehaviorFlags behaviorFlags)
			: base(behaviorFlags)
		{
			this.poly = new Poly2Ex(poly);
			this.fillProperties = fillProperties;
			this.lineProperties = lineProperties;
		}

		public V2DPolygon(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties,
			V2DObjectBehaviorFlags behaviorFlags)
			: base(behaviorFlags)
		{
			this.poly = new Poly2Ex(poly);
			this.fillProperties = fillProperties;
			this.lineProperties = lineProperties;
		}

		public V2DPolygon(Poly2Ex poly, FillProperties fillProperties, LineProperties lineProperties,
			V2DObjectBehaviorFlags behaviorFlags, int priority)
			: base(behaviorFlags, priority)
		{
			this.poly = new Poly2Ex(poly);
			this.fillProperties = fillProperties;
			this.lineProperties = lineProperties;
		}

		/// <summary>
		/// Used by Clone; the geometry goes into a new Poly2Ex while the property fields are
		/// assigned from the source.
		/// </summary>
		public V2DPolygon(V2DPolygon source)
			: base(source)
		{
			poly = new Poly2Ex(source.poly);
			fillProperties = source.fillProperties;
			lineProperties = source.lineProperties;
		}

		/// <summary>
		/// Reads the values that GetObjectData wrote, under the same keys.
		/// </summary>
		protected V2DPolygon(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			poly = (Poly2Ex)info.GetValue("poly", typeof(Poly2Ex));
			fillProperties = (FillProperties)info.GetValue("fillProps", typeof(FillProperties));
			lineProperties = (LineProperties)info.GetValue("lineProps", typeof(LineProperties));
		}
		#endregion

		#region Graphical Stuff

		#region OVerrides
		/// <summary>
		/// The box comes from the contour points alone, whatever view is passed.
		/// </summary>
		public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			return new V2DBoundingBox(poly.GetBBox());
		}

		/// <summary>
		/// Grows the box by scale times line width / 1000 so a wide edge stays inside it; with no
		/// view manager the scale is 50, so a width of 2 grows the box by 0.1.
		/// </summary>
		public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			V2DBoundingBox ret = GetBoundingBox(viewMan,viewMap);
			double scale = viewMan == null ? 50 : viewMan.Scale;
			ret.Inflate(scale * lineProperties.Width / 1000.0);
			return ret; 
		}

		/// <summary>
		/// A contour of n points gives n-1 segments, plus one from the last point to the first when
		/// closed, so a closed triangle gives 3. The result is null when the object is hidden and
		/// not in selected-only mode.
		/// </summary>
		public override Line2List GetLines()
		{
			if (Visible || DrawSelectedOnly)
			{
				Line2List ret = new Line2List();
				foreach (Poly2 p in poly.Contours)
				{
					for (int i = 1; i < p.PointCount; ++i )
					{
						int li = ret.Add(new Line2(p.Points[i-1],p.Points[i]));
					}
					if (p.Closed)
					{
						int li = ret.Add(new Line2(p.Points[p.PointCount-1],p.Points[0]));
					}
				}
				return ret;
			}
			return null;
		}

		/// <summary>
		/// Converts the polygon into a document object in world coordinates and gives back null for
		/// excluded objects, empty geometry or any failure.
		/// </summary>
		public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
		{
			if (viewMan2D == null)
				throw new BaseArgumentNullException("viewMan2D");
			if (viewMan2D.ViewManDoc == null)
				throw new BaseNullReferenceException("viewMan2D.ViewManDoc");

			if (DontSaveToSymbol)
				return null;

			BaseObject ret = null;
			try
			{
				Filled2DProperties fillProps = new Filled2DProperties(typeof(BasePoly), 0, Filled2DType.Poly, lineProperties, fillProperties);
				if(poly == null || poly.Contours == null)
					return null;
				// One contour has its duplicate and then colinear points removed, honouring
				// closedness, and the remaining count picks the type: 2 gives a BaseLine, 3 or
				// more a BasePoly, and 0 or 1 gives null.
				if (poly.Contours.Count == 1)
				{
					Poly2 p = poly.Contours[0];
					p.Points.RemoveDuplicates(true);
					p.Points.RemoveColinearPoints(p.Closed);
					if (p.Points.Count == 2)
					{
						Line2DProperties lineProps = new Line2DProperties(typeof(BaseLine), 0, fillProps.LineProps);
						ret = new BaseLine(viewMan2D.ViewManDoc, true,
						viewMan2D.ViewManCtoWC(new Vector3(p.Points[0])),
						viewMan2D.ViewManCtoWC(new Vector3(p.Points[1])), lineProps);
					}
					else if (p.Points.Count > 2)
					{
						// Duplicates are removed again after lifting the contour to 3D, before the
						// world transform.
						Poly3 p3 = new Poly3(p);
						p3.RemoveDuplicates();
						ret = new BasePoly(viewMan2D.ViewManDoc, true,
						viewMan2D.ViewManCtoWC(p3), fillProps);						
					}
				}
				else if (poly.Contours.Count > 1)
				{
					Poly3Ex pex = new Poly3Ex();

					foreach (Poly2 contour in poly.Contours)
					{
						if (contour != null && contour.Points != null)
						{
							Poly3 p = new Poly3(contour);
							p.RemoveDuplicates();
							int ci = pex.Contours.Add(viewMan2D.ViewManCtoWC(p));
						}
					}
					if (pex.Contours.Count > 0)
					{
						ret = new BasePolyEx(viewMan2D.ViewManDoc, true, pex, fillProps);
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "V2DPolygon.CreateBaseObject()", ex, LoggingType.Error);
				ret = null;
			}
			return ret;
		}

		/// <summary>
		/// Nothing is drawn when hidden; in selected-only mode the polygon is drawn only when
		/// highlighted-only is also set and the owner is highlighted.
		/// </summary>
		public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
		{
			if (Visible)
			{
				if (!DrawSelectedOnly || (DrawHighlightedOnly && owner != null && owner.IsHighlighted))
				{
					// In highlighted-only mode an owner that is not highlighted suppresses the
					// drawing.
					if (DrawHighlightedOnly && owner != null && !owner.IsHighlighted)
						return;
					// The colors are saved so that the finally block restores them even if drawing
					// throws.
					Color fillColor = fillProperties.FillColor, lineColor = lineProperties.LineColor;
					try
					{
						if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Highlighted))
						{
							fillProperties.FillColor = DrawUtil.HighlightColor;
							lineProperties.LineColor = DrawUtil.HighlightColor;
						}
						// Pale is applied after Highlighted, so setting both flags gives a paled
						// highlight color.
						if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Pale))
						{
							fillProperties.FillColor = DrawUtil.PaleColorFrom(fillProperties.FillColor);
							lineProperties.LineColor = DrawUtil.PaleColorFrom(lineProperties.LineColor);
						}
						Draw(viewMap, graphics);
					}
					finally
					{
						fillProperties.FillColor = fillColor;
						lineProperties.LineColor = lineColor;
					}
				}
			}
		}

		/// <summary>
		/// Draws with the selection color from the settings unless DrawAlwaysNormal keeps the
		/// object's own colors.
		/// </summary>
		public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
		{
			if (Visible || DrawSelectedOnly)
			{
				Color fillColor = fillProperties.FillColor, lineColor = lineProperties.LineColor;
				try
				{
					if (!DrawAlwaysNormal)
					{
						fillProperties.FillColor = Application.Settings.Selection.SelectionColor;
						lineProperties.LineColor = Application.Settings.Selection.SelectionColor;
					}
					Draw(viewMap, graphics);
				}
				finally
				{
					fillProperties.FillColor = fillColor;
					lineProperties.LineColor = lineColor;
				}
			}
		}

		/// <summary>
		/// Finds the vertex nearest to point within distance, inclusive. A later vertex replaces
		/// the current one only if it is strictly nearer, so ties keep the first one found. With
		/// distance 5 and vertices 3 and 4 away, the one at 3 wins.
		/// </summary>
		public override bool SnapToPoint(ViewMap2D viewMap,
			Vector2 point,
			Vector2 snapPoint,
			double distance)
		{
			bool result = false;
			double dis = 0;
			Vector2 pp = null;

			foreach (Poly2 p in poly.Contours)
			{
				foreach (Vector2 v in p.Points)
				{
					double tempdis = point.GetDistanceTo(v);
					if (distance >= tempdis)
					{
						if (!result)
						{
							dis = tempdis;
							pp = v;
							result = true;
						}
						else if (tempdis < dis)
						{
							dis = tempdis;
							pp = v;
						}
					}
				}
			}

			if (result)
			{
				if (snapPoint != null)
					snapPoint.CopyValuesFrom(pp);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Projects point onto each edge and keeps the nearest foot that lies on its segment and
		/// within distance. Edges shorter than 0.00001 are skipped. The closing edge counts only
		/// for closed contours whose ends differ. A point beyond both ends of an edge gets no hit
		/// from that edge.
		/// </summary>
		public override bool SnapToLine(ViewMap2D viewMap,
			Vector2 point,
			Line2 snapLine,
			Vector2 snapPoint,
			double distance)
		{
			bool result = false;
			double dis = 0;
			Vector2 pp = null;
			Line2 line2 = null;

			foreach (Poly2 p in poly.Contours)
			{
				for (int i = 1; i < p.PointCount; ++i)
				{
					Line2 l = new Line2(p.Points[i - 1], p.Points[i]);
					if (l.Length < 0.00001)
						continue;
					Vector2 result1 = l.PerpendicularPoint(point);
					bool flag = l.OnLineSegment(result1);
					if (flag)
					{
						double dis2 = point.GetDistanceTo(result1);
						if (distance >= dis2)
						{
							if (!result)
							{
								dis = dis2;
								pp = result1;
								line2 = l;
								result = true;
							}
							else if (dis > dis2)
							{
								dis = dis2;
								pp = result1;
								line2 = l;
							}
						}
					}
				}
				if (p.Closed)
				{
					if (!Vector2.NearEqual(p.Points[p.PointCount - 1], p.Points[0]))
					{
						Line2 l2 = new Line2(p.Points[p.PointCount - 1], p.Points[0]);
						Vector2 result2 = l2.PerpendicularPoint(point);
						bool flag2 = l2.OnLineSegment(result2);
						if (flag2)
						{
							double dis2 = point.GetDistanceTo(result2);
							if (distance >= dis2)
							{
								if (!result)
								{
									dis = dis2;
									pp = result2;
									line2 = l2;
									result = true;
								}
								else if (dis > dis2)
								{
									dis = dis2;
									pp = result2;
									line2 = l2;
								}
							}
						}
					}
				}
			}
			if (result)
			{
				if (snapPoint != null)
					snapPoint.CopyValuesFrom(pp);
				// The winning edge is copied into the caller's line so the caller also learns
				// which edge was hit.
				if (snapLine != null)
					line2.CopyValuesTo(snapLine);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Hits only edges, through SnapToLine, not the filled interior; on a hit, distance is
		/// replaced by the distance to the snapped point.
		/// </summary>
		public override bool SelectByPoint(ViewMap2D viewMap,
			Vector2 point,
			ref double distance)
		{
			Line2 l = new Line2();
			Vector2 p = new Vector2();
			double snapDist = distance;
			if (SnapToLine(viewMap, point, l, p, snapDist))
			{
				distance = point.GetDistanceTo(p);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Rectangle selection never selects this polygon.
		/// </summary>
		public override bool SelectByRect(ViewMap2D viewMap,
			BBox2 rect,
			ref double distance)
		{
			return false;
		}

		public override object Clone()
		{
			return new V2DPolygon(this);
		}

		/// <summary>
		/// Only the geometry is transformed; the fill and line settings stay as they are.
		/// </summary>
		public override void Transform(Matrix4 matrix)
		{
			poly.Transform(matrix);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("poly", poly);
			info.AddValue("fillProps", fillProperties);
			info.AddValue("lineProps", lineProperties);
		}

		#endregion

		#region Helper functions

		/// <summary>
		/// Only closed contours with more than two points are added to the fill path, so open
		/// contours get an edge but no fill. Their device points are gathered so that Draw can
		/// bound the brush.
		/// </summary>
		private void AddEnclosedTexturePolygons(ViewMap2D viewMap2d, GraphicsPath gp, List<Point> points)
		{
			foreach (Poly2 p in poly.Contours)
			{
				if (p.Closed)
				{
					if (p.PointCount > 2)
					{
						Point[] pts = new Point[p.PointCount];
						for (int i = 0; i < p.PointCount; ++i)
							pts[i] = viewMap2d.ViewManCtoDC(p.Points[i]);
						gp.AddPolygon(pts);
						points.AddRange(pts);
					}
				}
			}
		}

		/// <summary>
		/// The horizontal V2DLine of length frame gives CreateScaledPen a line to scale the
		/// template pattern against.
		/// </summary>
		private Pen CreateDeviationLinePen(ViewMap2D viewMap2d, Graphics graphics, LineProperties lineProps, double frame)
		{
			V2DObject l = new V2DLine(new Line2(0, 0, frame, 0), lineProps, V2DObjectBehaviorFlags.None);
			return viewMap2d.CreateScaledPen(lineProps, graphics, l);
		}
		/// <summary>
		/// Maps the clip's bottom-left and top-right device corners to the minimum and maximum view
		/// points, intersects that with the box, and maps the result back to device pixels. When
		/// they don't overlap, RectangleF.Intersect returns an empty rectangle, both corners map
		/// from the same point, and the width is 0, which the caller rejects. Failures are logged
		/// and return false.
		/// </summary>
		internal static bool TryCalculatingIntersectionOfBBox2AndVisibleClipBounds(ViewMap2D vm2, Graphics graphics, BBox2 bbox, out Rectangle intersectingRectangle, out PointF targetOrigin)
		{
			intersectingRectangle = Rectangle.Empty;
			targetOrigin = PointF.Empty;
			try
			{
				RectangleF cr = graphics.VisibleClipBounds;
				if (cr.IsEmpty) cr = graphics.ClipBounds;	// libgdiplus gives a printer's page no visible bounds; Windows gives its clip
				Vector2 min = vm2.DCtoViewManC(Point.Round(new PointF(cr.Left, cr.Bottom)));
				Vector2 max = vm2.DCtoViewManC(Point.Round(new PointF(cr.Right, cr.Top)));
				RectangleF clip = new RectangleF((float)min.x, (float)min.y, (float)(max.x - min.x), (float)(max.y - min.y));
				RectangleF bb = new RectangleF((float)bbox.min.x, (float)bbox.min.y, (float)(bbox.max.x - bbox.min.x), (float)(bbox.max.y - bbox.min.y));
				RectangleF inter = RectangleF.Intersect(clip, bb);
				Point vm = vm2.ViewManCtoDC(new Vector2(inter.Left, inter.Bottom));
				Point vma = vm2.ViewManCtoDC(new Vector2(inter.Right, inter.Top));
				intersectingRectangle = new Rectangle(vm.X, vm.Y, vma.X - vm.X, vma.Y - vm.Y);
				targetOrigin = new PointF(0, 0);
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
				return false;
			}

		}
		/// <summary>
		/// libgdiplus draws a texture or linear gradient brush on a printer's page (the one with no visible bounds, above) in
		/// points, whatever the page unit; a brush built and placed in the page's pixels is scaled to points there, so it prints
		/// as the screen shows it. Other brushes, the screen, the print preview and Windows keep the brush as it is.
		/// </summary>
		internal static void ScaleTextureToPrinterPage(Graphics graphics, Brush brush)
		{
			// At 600 dpi the factor is 72 / 600 = 0.12.
			if (!graphics.VisibleClipBounds.IsEmpty)
				return;
			if (brush is TextureBrush)
				((TextureBrush)brush).ScaleTransform(72f / graphics.DpiX, 72f / graphics.DpiY, MatrixOrder.Append);
			else if (brush is LinearGradientBrush)
				((LinearGradientBrush)brush).ScaleTransform(72f / graphics.DpiX, 72f / graphics.DpiY, MatrixOrder.Append);
		}
		private bool DrawLineFromPointToPoint(ViewMap2D viewMap2d, Graphics graphics, ref PointF cur, double ch1, CustomHatchDesign design, List<object> pensAndPoints, ref double offset, ref bool beCreate, ref double h, ref bool beTurn, ref int beZero)
		{
			int k = pensAndPoints.Count - 1;
			for (int j = design.CHatchLineList.Count - 1; j >= 0; --j)
			{
				CustomHatchLine line = design.CHatchLineList[j];
				if (line == null)
					continue;
				if (line.BCreate)
				{
					beCreate = true;
					if (k >= pensAndPoints.Count || k < 0)
						break;

					double off = line.DDistance * ch1;
					PointF nextPoint = (PointF)viewMap2d.ViewManCtoDC(new Vector2(0, off));
					double temp = Math.Abs(nextPoint.Y - cur.Y);

					// A spacing under about one pixel would never reach the clip edge, so h is
					// pushed to MaxValue and the pass stops.
					if (temp < 1.000001)
					{
						h = double.MaxValue;
						return false;
					}

					if (beTurn == false)
					{
						offset -= temp;
						h += temp;
					}
					beTurn = false;

					this.DrawPenAndPoint(viewMap2d, cur, graphics, pensAndPoints, k, offset);
					--k;
				}
			}

			if (false == beCreate)
				return false;
			// Counts the steps that drew lines; a count of zero makes the caller fill a fallback
			// pattern.
			++beZero;
			return true;
		}

		/// <summary>
		/// The upward twin of the step above. It walks the lines forward with pen entries from the
		/// start of the list, each moving offset up and h down. With 10 px spacing and a clip top
		/// of -25, it draws at -10, -20 and -30.
		/// </summary>
		private bool DrawLineFromPointToPoint1(ViewMap2D viewMap2d, Graphics graphics, ref PointF cur, double ch1, CustomHatchDesign design, List<object> pensAndPoints, ref double offset, ref bool beCreate, ref double h, ref int beZero)
		{
			int k = 0;
			foreach (CustomHatchLine line in design.CHatchLineList)
			{
				if (line.BCreate)
				{
					beCreate = true;
					if (k >= pensAndPoints.Count)
					{
						break;
					}
					double off = line.DDistance * ch1;
					PointF nextPoint = (PointF)viewMap2d.ViewManCtoDC(new Vector2(0, off));
					double temp = Math.Abs(nextPoint.Y - cur.Y);

					if (temp < 1.000001)
					{
						h = double.MaxValue;
						return false;
					}
					offset += temp;
					h -= temp;
					this.DrawPenAndPoint(viewMap2d, cur, graphics, pensAndPoints, k, offset);
					++k;
				}
			}
			if (false == beCreate)
				return false;
			++beZero;
			return true;
		}

		/// <summary>
		/// Draws the horizontal at y = -offset from x = 0 out to the right clip edge and out to the
		/// left clip edge, each only when that edge lies on that side of 0. The line therefore
		/// spans the clip width in the rotated space.
		/// </summary>
		private void DrawPenAndPoint(ViewMap2D viewMap2d, PointF pposo, Graphics graphics, List<object> pensAndPoints, int vth, double offset)
		{
			if (graphics.ClipBounds.Right > 0)
			{
				PointF posz = new PointF(0, -(float)offset), curp = new PointF(graphics.ClipBounds.Right, posz.Y);
				this.DrawPenAndPoint(viewMap2d, graphics, pensAndPoints, vth, ref posz, ref curp);
			}
			if (graphics.ClipBounds.Left < 0)
			{
				PointF posz = new PointF(0, -(float)offset), curp = new PointF(graphics.ClipBounds.Left, posz.Y);
				this.DrawPenAndPoint(viewMap2d, graphics, pensAndPoints, vth, ref posz, ref curp);
			}
		}
		/// <summary>
		/// A Pen entry draws a straight horizontal line. A two-element array holds a pen and a
		/// V2DDeviationLine. That line receives the end points in view coordinates, generates its
		/// device points and is drawn as a polyline, or skipped when it yields no points.
		/// </summary>
		private void DrawPenAndPoint(ViewMap2D viewMap2d, Graphics graphics, List<object> pensAndPoints, int vth, ref PointF pposo, ref PointF curp)
		{
			if (pensAndPoints[vth] is Pen)
			{
				Pen pen = pensAndPoints[vth] as Pen;
				graphics.DrawLine(pen, pposo.X, pposo.Y, curp.X, pposo.Y);
			}
			else if (pensAndPoints[vth] is object[])
			{
				object[] objs = pensAndPoints[vth] as object[];
				if (objs.Length == 2)
				{
					V2DDeviationLine line = objs[1] as V2DDeviationLine;
					Point[] pp;
					Vector2 vector2s = viewMap2d.DCtoViewManC(Point.Round(pposo));
					Vector2 vector2e = viewMap2d.DCtoViewManC(Point.Round(curp));
					double width = Vector2.GetDistanceTo(vector2s, vector2e);
					line.SetEndPoints(vector2s, vector2e);
					line.CreateLinePoints(viewMap2d, out pp);
					if (pp.Length < 1)
					{
						return;
					}
					Pen pen = objs[0] as Pen;
					graphics.DrawLines(pen, pp);
				}
			}
		}

		/// <summary>
		/// Builds one list per design with one entry per created line, in line order. The step
		/// methods rely on that order when they index by position. Template styles get a pen sized
		/// to width. Excursion styles also get a cloned deviation style scaled by DDeviation times
		/// scale, so the style kept in the list stays unchanged.
		/// </summary>
		private void CreatePensDeviDesignsEx(ViewMap2D viewMap2d, Graphics graphics, double width, double scale, List<List<object>> pensAndPoints)
		{
			foreach (CustomHatchDesign design in fillProperties.CHatch.CHatchDesignList)
			{
				List<object> pens = new List<object>();
				foreach (CustomHatchLine line in design.CHatchLineList)
				{
					if (line.BCreate)
					{
						LineStyle type = line.LineProps.LineStyle;
						if (LineStyle.CustomTemplate == type)
						{
							Pen defaultPen = CreateDeviationLinePen(viewMap2d, graphics, line.LineProps, width);

							pens.Add(defaultPen);
						}
						else if (LineStyle.CustomTemplateExcursion == type)
						{
							Pen defaultPen = CreateDeviationLinePen(viewMap2d, graphics, line.LineProps, width);
							GDIDeviationLineStyle style = DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(line.LineProps.PenStyle).Clone() as GDIDeviationLineStyle;
							style.CalculateScale(line.DDeviation * scale);
							V2DDeviationLine deviationLine = new V2DDeviationLine(new Line2(0, 0, width, 0), line.LineProps, style, V2DObjectBehaviorFlags.None);
							pens.Add(new object[] { defaultPen, deviationLine });
						}
						else
						{
							pens.Add(viewMap2d.CreateScaledPen(line.LineProps, graphics));
						}
					}
				}
				pensAndPoints.Add(pens);
			}
		}

		/// <summary>
		/// Fills, then outlines. A custom hatch paints through its own bitmap brush and leaves
		/// fillBrush null, so the general fill is skipped. A null from CreateBrush also skips the
		/// fill.
		/// </summary>
		protected virtual void Draw(ViewMap2D viewMap, Graphics graphics)
		{
			Brush fillBrush = null;
			if (fillProperties.FillStyle == FillStyle.CustomHatch)
			{
				DrawCutomHatch(viewMap, graphics);
			}
			else
			{
				fillBrush = fillProperties.CreateBrush();
			}
			if (fillBrush != null)
			{
				using (fillBrush)
				using (GraphicsPath gp = new GraphicsPath())
				{
					List<Point> p = new List<Point>();
					AddEnclosedTexturePolygons(viewMap, gp, p);

					// Transformable brushes are fitted to the device bounds of the filled points.
					if (fillProperties.IsTransformableBrush(fillBrush))
					{
						Rectangle b = DrawUtil.ComputeBounds(p.ToArray());
						fillProperties.TransformBrush(fillBrush, b);
						ScaleTextureToPrinterPage(graphics, fillBrush);
					}
					graphics.FillPath(fillBrush, gp);
				}
			}
			Pen edgePen = null;
			if (lineProperties.LineStyle == LineStyle.CustomTemplate)
			{
				// A template edge pen is scaled against the width of the bounding box.
				double width = poly.GetBBox().Width;
				edgePen = CreateDeviationLinePen(viewMap, graphics, lineProperties, width);		
			}
			else
			{
				edgePen = viewMap.CreateScaledPen(lineProperties, graphics);
			}
			if (edgePen != null)
			{
				using (edgePen)
				{
					foreach (Poly2 p in poly.Contours)
					{
						Point[] pp = new Point[p.PointCount];
						for (int i = 0; i < p.PointCount; ++i)
							pp[i] = viewMap.ViewManCtoDC(p.Points[i]);
						// DrawPolygon joins the last point back to the first, and DrawLines leaves
						// open contours open.
						if (p.Closed)
							graphics.DrawPolygon(edgePen, pp);
						else
							graphics.DrawLines(edgePen, pp);
					}
				}
			}
		}

		/// <summary>
		/// When no brush is made, the null fails the TextureBrush test and nothing is filled.
		/// </summary>
		private void DrawCutomHatch(ViewMap2D viewMap2d, Graphics graphics)
		{
			PointF pposo;

			Rectangle bitmapRect;

			Brush tb = CreateCutomHatchBrush(viewMap2d, graphics, out bitmapRect, out pposo);
			using (tb)
			using (GraphicsPath gp = new GraphicsPath())
			{
				List<Point> p = new List<Point>();
				AddEnclosedTexturePolygons(viewMap2d, gp, p);

				if (tb is TextureBrush)
				{
					TextureBrush tb1 = tb as TextureBrush;

					// Moves bitmap pixel (0, 0) onto the device corner of the visible
					// intersection.
					tb1.TranslateTransform(bitmapRect.Left, bitmapRect.Top, MatrixOrder.Append);
					ScaleTextureToPrinterPage(graphics, tb1);

					graphics.FillPath(tb, gp);
				}

			}
		}

		/// <summary>
		/// Renders the hatch into a bitmap sized to the visible part of the bounding box. All
		/// designs start from the device point of view (-25, 0), and offset is always (0, 0). It
		/// returns null when there is no hatch, no visible area or an error.
		/// </summary>
		protected Brush CreateCutomHatchBrush(ViewMap2D viewMap, Graphics graphics, out Rectangle bitmapRect, out PointF offset)
		{
			List<List<object>> pensAndPoints = null;
			Bitmap tb = null;
			Graphics graphics1 = null;
			bitmapRect = Rectangle.Empty;
			offset = PointF.Empty;
			try
			{
				if (fillProperties.CHatch == null)
				{
					return null;
				}

				BBox2 po = poly.GetBBox();
				PointF posi = (PointF)viewMap.ViewManCtoDC(new Vector2(-25, 0));
				// The view scale serves as ch1 when converting line spacings and for scaling
				// deviation styles.
				double scale = viewMap.ViewMan2D.Scale;

				pensAndPoints = new List<List<object>>();
				//create Pens and designs;
				CreatePensDeviDesignsEx(viewMap, graphics, 10, scale, pensAndPoints);

				if (!TryCalculatingIntersectionOfBBox2AndVisibleClipBounds(viewMap, graphics, po, out bitmapRect, out offset))
					return null;

				if (bitmapRect.Width == 0 || bitmapRect.Height == 0)
					return null;

				Rectangle recta = new Rectangle(0, 0, bitmapRect.Width, bitmapRect.Height);

				int graphicsnum = 0;
				tb = new System.Drawing.Bitmap(recta.Width, recta.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

				using (tb)
				{
					graphics1 = Graphics.FromImage(tb);

					int p = 0;
					foreach (CustomHatchDesign design in fillProperties.CHatch.CHatchDesignList)
					{
						if (p >= pensAndPoints.Count)
							break;

						List<object> pens = pensAndPoints[p++];

						// The hatch origin relative to the bitmap's top-left corner.
						float xPoint = posi.X - bitmapRect.Left;
						float yPoint = posi.Y - bitmapRect.Top;
						// DAngle is negated and turned from radians into degrees, so pi/6 gives
						// -30.
						float dragree = (float)(-design.DAngle * 180 / Math.PI);
						// Resetting the transform keeps one design's rotation from stacking onto
						// the next.
						graphics1.Transform = new Matrix();
						graphics1.RotateTransform(dragree, MatrixOrder.Append);
						graphics1.TranslateTransform(xPoint, yPoint, MatrixOrder.Append);
						// libgdiplus gives a rotated graphics' VisibleClipBounds with part of the bitmap's area or none: the clip
						// is set to the bitmap's area in the rotated coordinates, the bounds Windows Forms gives, and read back.
						using (Matrix toBitmap = graphics1.Transform)
						using (GraphicsPath area = new GraphicsPath())
						{
							toBitmap.Invert();
							area.AddRectangle(recta);
							area.Transform(toBitmap);
							graphics1.SetClip(area.GetBounds());
						}

						bool beCreate = false;
						double osffer = 0;
						double h = 0;
						bool beTurn = true;
						// Draws downward from the origin until h reaches the clip bottom.
						while (h < graphics1.ClipBounds.Bottom)
						{
							if (!DrawLineFromPointToPoint(viewMap, graphics1, ref posi, scale, design, pens, ref osffer, ref beCreate, ref h, ref beTurn, ref graphicsnum))
								break;
						}
						// beCreate and the drawn-step count carry over; only the position resets
						// for the upward pass.
						osffer = 0;
						h = 0;

						while (h > graphics1.ClipBounds.Top)
						{
							if (!DrawLineFromPointToPoint1(viewMap, graphics1, ref posi, scale, design, pens, ref osffer, ref beCreate, ref h, ref graphicsnum))
								break;
						}
					}


					if (tb != null)
					{
						// When no step drew anything, for example because every spacing was under
						// a pixel, the bitmap gets a 25% hatch on white. It uses the first
						// non-empty color of a created line, or light gray.
						if (graphicsnum == 0)
						{
							try
							{
								Color lineColor = Color.Empty;
								foreach (CustomHatchDesign design in fillProperties.CHatch.CHatchDesignList)
								{
									foreach (CustomHatchLine line in design.CHatchLineList)
									{
										if (line.BCreate)
										{
											if (!line.LineProps.LineColor.IsEmpty)
											{
												lineColor = line.LineProps.LineColor;
												break;
											}
										}
									}
									if (!lineColor.IsEmpty)
										break;
								}
								if (lineColor.IsEmpty)
									lineColor = Color.LightGray;
								graphics1 = Graphics.FromImage(tb);
								Brush tb1 = new HatchBrush(HatchStyle.Percent25, lineColor, Color.White);
								graphics1.FillRectangle(tb1, recta);
							}
							catch
							{
							}
						}
						// The brush covers the whole bitmap rectangle.
						return tb == null ? null : new System.Drawing.TextureBrush(tb, recta);
					}
				}
				return null;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
			finally
			{
				// The pen lists are dropped and the bitmap's Graphics is disposed on every exit
				// path.
				if (pensAndPoints != null)
				{
					pensAndPoints.Clear();
					pensAndPoints = null;
				}
				if (graphics1 != null)
				{
					graphics1.Dispose();
					graphics1 = null;
				}
			}
		}

		#endregion

		#region Properties
		/// <summary>
		/// These return the fields themselves, so changes made through them change this polygon.
		/// </summary>
		public Poly2Ex Poly { get { return poly; } }
		public LineProperties LineProps { get { return lineProperties; } }
		public FillProperties FillProps { get { return fillProperties; } }
		#endregion
	}
	#endregion
}
