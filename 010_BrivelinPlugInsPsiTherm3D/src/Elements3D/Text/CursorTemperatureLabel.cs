/*
 * Shows a live preview of a temperature label and a small crosshair at the mouse while
 * ToolTemperatureLabel collects its two points. Draw works only in the view map where the tool
 * took its first point. There it builds a polygon from the tool's points, appends the cursor
 * point, and lets the private UpdateParams trace a text frame around that point to match the
 * current horizontal and vertical alignment. The frame size is held in width and height. The tool
 * sets them through the internal UpdateParams once the first point is accepted; until then both
 * keep their 0.1 default.
 */
using System;
using System.Drawing;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Text
{
	/// <summary>
	/// Special CursorDim cursor class for TemperatureLabel to support the dynamic contour
	/// </summary>
	public class CursorTemperatureLabel : Brivelin.CyCore.Cursors.Cursor
	{
		/// <summary>
		/// Owning tool; Draw reads its points, count, start view map and text properties on every
		/// repaint.
		/// </summary>
		private readonly Tools.ToolTemperatureLabel m_ToolTemperatureLabel;

		/// <summary>
		/// World-space frame size for the preview. The internal UpdateParams writes it and the
		/// private UpdateParams reads it.
		/// </summary>
		private double width = 0.1;
		private double height = 0.1;

		public CursorTemperatureLabel(Tools.ToolTemperatureLabel labelTool) : base(labelTool)
		{
			m_ToolTemperatureLabel = labelTool;
		}

		#region ICursor implementation: public methods

		public override void Draw(System.Drawing.Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			// Nothing is drawn, crosshair included, when there is no start view map or the mouse
			// is over a different view map, so the preview stays in the view of the first point.
			if (m_ToolTemperatureLabel == null)
			{
				return;
			}
			if (m_ToolTemperatureLabel.StartViewMap == null)
			{
				return;
			}
			if (!m_ToolTemperatureLabel.StartViewMap.Equals(viewMap))
			{
				return;
			}

			Point p = viewMap.WCtoDC(point);

			// With at least one point collected, the preview is rebuilt on each call. Lines3D is
			// cleared so earlier frames do not pile up, the cursor point becomes the end of the
			// leader, and the frame outline follows it.
			if (m_ToolTemperatureLabel.Count > 0)
			{
				//preview of element
				Lines3D.Clear();

				Poly3 labelPoly = new Poly3(m_ToolTemperatureLabel.Points);
				int i = labelPoly.Points.Add(point);
				UpdateParams(viewMap.ViewMan as ViewMan2D, labelPoly, point);

				Lines3DAddPoly(labelPoly);

				base.Draw(graphics, viewMap, new Vector3());
			}

			//Onscreen cursor
			using (GdiXorDrawing gdi = new GdiXorDrawing(graphics, lineWidth, lineColor))
			{
				// Crosshair of two 20-pixel strokes centred on the device point: a cursor at (100,
				// 50) gives a vertical line from (100, 40) to (100, 60) and a horizontal one from
				// (90, 50) to (110, 50).
				Point tmppoint1 = new Point(p.X, p.Y - 10);
				Point tmppoint2 = new Point(p.X, p.Y + 10);
				gdi.DrawLine(tmppoint1, tmppoint2);
				tmppoint1.X = p.X - 10;
				tmppoint1.Y = p.Y;
				tmppoint2.X = p.X + 10;
				tmppoint2.Y = p.Y;
				gdi.DrawLine(tmppoint1, tmppoint2);
			}
		}

		#endregion

		/// <summary>
		/// Gets the text extent in world units for the given view. For unscaled text on a 2D view
		/// manager it is multiplied by the manager's scale, so a width of 0.5 at scale 50 becomes
		/// 25. A null view or null properties leave the previous size in place.
		/// </summary>
		internal void UpdateParams(CyCore.IView view, CyCore.Text.TextProperties textProps)
		{
			if (view == null || textProps == null)
			{
				return;
			}

			textProps.UpdateWorldDimensions(view, ref height, ref width);

			CyCore.ViewMan2D viewMan2d = view.ViewMap.ViewMan as CyCore.ViewMan2D;

			if (!textProps.TextData.Scaled && viewMan2d != null)
			{
				width *= viewMan2d.Scale;
				height *= viewMan2d.Scale;
			}
		}

		/// <summary>
		/// Appends a frame outline to frame, anchored at origin, for the current alignment. Each
		/// branch ends back at origin, so the outline closes where the leader ends.
		/// </summary>
		private void UpdateParams(CyCore.ViewMan2D viewMan2d, Poly3 frame, Vector3 origin)
		{
			CyCore.Text.TextProperties textProps = m_ToolTemperatureLabel.TextProps;
			if(textProps == null || viewMan2d == null)
			{
				return;
			}

			// manh and manv are the view manager's unit X and Y mapped to world coordinates, minus
			// the mapped origin. They give the world directions of the view's horizontal and
			// vertical, so the frame follows the view's orientation.
			Vector3 worldOrigin = viewMan2d.ViewManCtoWC(CyMath.Vector3.zeroVector);
			Vector3 manh = viewMan2d.ViewManCtoWC(CyMath.Vector3.unitX);
			Vector3 manv = viewMan2d.ViewManCtoWC(CyMath.Vector3.unitY);

			manv -= worldOrigin;
			manh -= worldOrigin;

			if (manv == null || manh == null)
			{
				return;
			}

			if(textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Left && textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Top)
			{

				// Left/Top: with manh (1,0,0), manv (0,1,0), width and height 0.1 and origin
				// (0,0,0), the points are (0,0.1,0), (0.1,0.1,0), (0.1,0,0) and then origin again.
				int n1 = frame.Points.Add(origin + manv * (height));
				int n2 = frame.Points.Add(origin + manh * width + manv * (height));
				int n3 = frame.Points.Add(origin + manh * width);
				int n4 = frame.Points.Add(origin);
			}
			else if (textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Left)
			{
				if (textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Center)
				{
					// Left/Center spans half the height on each side of the anchor along manv and
					// returns to origin from the lower anchor-side corner.
					int n1 = frame.Points.Add(origin + manv * (0.5 * height));
					int n2 = frame.Points.Add(origin + manh * width + manv * (0.5 * height));
					int n3 = frame.Points.Add(origin + manh * width - manv * (0.5 * height));
					int n4 = frame.Points.Add(origin - manv * (0.5 * height));
					int n5 = frame.Points.Add(origin);
				}
				else if (textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Bottom)
				{
					int n1 = frame.Points.Add(origin + manh * width);
					int n2 = frame.Points.Add(origin + manh * width - manv * (height));
					int n3 = frame.Points.Add(origin - manv * (height));
					int n4 = frame.Points.Add(origin);
				}
			}
			else if (textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Center && textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Bottom)
			{
				// Center/Bottom spans half the width on each side along manh and extends a full
				// height toward -manv.
				int n1 = frame.Points.Add(origin + manh * (0.5 * width));
				int n2 = frame.Points.Add(origin + manh * (0.5 * width) - manv * (height));
				int n3 = frame.Points.Add(origin - manh * (0.5 * width) - manv * (height));
				int n4 = frame.Points.Add(origin - manh * (0.5 * width));
				int n5 = frame.Points.Add(origin);
			}
			else if (textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Right && textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Bottom)
			{
				int n1 = frame.Points.Add(origin - manv * (height));
				int n2 = frame.Points.Add(origin - manh * width - manv * (height));
				int n3 = frame.Points.Add(origin - manh * width);
				int n4 = frame.Points.Add(origin);
			}
			else if (textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Right && textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Center)
			{
				int n1 = frame.Points.Add(origin - manv * (0.5 * height));
				int n2 = frame.Points.Add(origin - manh * width - manv * (0.5 * height));
				int n3 = frame.Points.Add(origin - manh * width + manv * (0.5 * height));
				int n4 = frame.Points.Add(origin + manv * (0.5 * height));
				int n5 = frame.Points.Add(origin);
			}
			else if (textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Right && textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Top)
			{
				int n1 = frame.Points.Add(origin - manh * width);
				int n2 = frame.Points.Add(origin - manh * width + manv * (height));
				int n3 = frame.Points.Add(origin + manv * (height));
				int n4 = frame.Points.Add(origin);
			}
			else if (textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Center && textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Top)
			{
				int n1 = frame.Points.Add(origin - manh * (0.5 * width));
				int n2 = frame.Points.Add(origin - manh * (0.5 * width) + manv * (height));
				int n3 = frame.Points.Add(origin + manh * (0.5 * width) + manv * (height));
				int n4 = frame.Points.Add(origin + manh * (0.5 * width));
				int n5 = frame.Points.Add(origin);
			}
			else if (textProps.TextData.HAlign == CyGUI.Drawing.HAlignment.Center)
			{
				if (textProps.TextData.VAlign == CyGUI.Drawing.VAlignment.Center)
				{
					// Center/Center puts the anchor in the middle of the frame, so the frame's
					// bottom edge is intersected with the polygon edge at the last index. On a
					// hit, the last point, which is the cursor point added in Draw, is swapped for
					// the intersection.
					Line3 bottomLine = new Line3(origin - manh * (0.5 * width) - manv * (0.5 * height), origin + manh * (0.5 * width) - manv * (0.5 * height));

					CyMath.IntersectionResult intersectRes = new Line3(frame.GetEdge(frame.EdgeCount - 1)).Intersection(bottomLine);

					if (intersectRes.IsIntersecting)
					{
						frame.Points.RemoveAt(frame.Points.Count - 1);
						int n1 = frame.Points.Add(intersectRes.Intersection3);
					}

					// The rectangle is traced bottom-left, top-left, top-right, bottom-right. It
					// is closed back at the intersection only when there was a hit; otherwise it
					// ends at the bottom-right corner.
					int n2 = frame.Points.Add(origin - manh * (0.5 * width) - manv * (0.5 * height));
					int n3 = frame.Points.Add(origin - manh * (0.5 * width) + manv * (0.5 * height));
					int n4 = frame.Points.Add(origin + manh * (0.5 * width) + manv * (0.5 * height));
					int n5 = frame.Points.Add(origin + manh * (0.5 * width) - manv * (0.5 * height));

					if (intersectRes.IsIntersecting)
					{
						int n6 = frame.Points.Add(intersectRes.Intersection3);
					}
				}
			}
		}
	}
}
