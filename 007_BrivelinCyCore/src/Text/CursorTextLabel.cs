/*
 * Draws the rubber-band feedback while a text label is being placed: a pixel crosshair at the
 * pointer and, once the tool holds a picked point, a leader from the tool's points to the pointer
 * plus an outline of the label box. UpdateInputPoints builds that box from the view's axis
 * directions and the stored text extents, and its corners depend on the horizontal and vertical
 * alignment in the tool's text properties. UpdateDimensions refreshes the extents from the text
 * properties; until it is called they stay at 0.1.
 */
namespace Brivelin.CyCore.Text
{
	using System.Drawing;
	using Brivelin.CyCore.Cursors;
	using Brivelin.CyGUI;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo3D;

	using Brivelin.CyGUI.Drawing;

	public class CursorTextLabel : Cursor
	{
		private readonly TextLabelTool textLabelTool;
		/// <summary>
		/// World-unit extents of the label box; UpdateInputPoints lays textHeight along the view x
		/// direction (cv1) and textWidth along the view y direction (cv2).
		/// </summary>
		private double textWidth = 0.1;
		private double textHeight = 0.1;

		public CursorTextLabel(TextLabelTool labelTool)
			: base(labelTool)
		{
			textLabelTool = labelTool;
		}

		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			if (textLabelTool == null)
			{
				return;
			}

			Point pixPoint = viewMap.WCtoDC(point);

			if (textLabelTool.Count > 0)
			{
				Lines3D.Clear();

				// The polyline holds the tool's picked points and then the pointer, so its last
				// edge is the leader into the label.
				Poly3 poly = new Poly3(textLabelTool.Points);
				poly.Points.Add(point);

				ViewMan2D viewMan2D = viewMap.ViewMan as ViewMan2D;
				// When the view manager is not a ViewMan2D, no box is appended and only the leader
				// is drawn.
				UpdateInputPoints(viewMan2D, poly, point);

				Lines3DAddPoly(poly);

				base.Draw(graphics, viewMap, new Vector3());
			}

			// XOR drawing lets the crosshair be erased by drawing it again; each arm reaches 10
			// pixels either side of the pointer, giving a 20-pixel cross.
			using (GdiXorDrawing xorDrawing = new GdiXorDrawing(graphics, lineWidth, lineColor))
			{
				Point from = new Point(pixPoint.X, pixPoint.Y - 10);
				Point to = new Point(pixPoint.X, pixPoint.Y + 10);
				xorDrawing.DrawLine(from, to);

				from.X = pixPoint.X - 10;
				from.Y = pixPoint.Y;
				to.X = pixPoint.X + 10;
				to.Y = pixPoint.Y;
				xorDrawing.DrawLine(from, to);
			}
		}

		internal void UpdateDimensions(IView view, TextProperties textProperties)
		{
			if (view == null || textProperties == null)
			{
				return;
			}

			// The extents are updated in place; for unscaled text they are then multiplied by the
			// 2D view's scale, e.g. 0.1 at scale 50 becomes 5.
			textProperties.UpdateWorldDimensions(view, ref textWidth, ref textHeight);

			ViewMan2D viewMan2D = view.ViewMap.ViewMan as ViewMan2D;
			if (!textProperties.TextData.Scaled && viewMan2D != null)
			{
				textWidth *= viewMan2D.Scale;
				textHeight *= viewMan2D.Scale;
			}
		}

		private void UpdateInputPoints(ViewMan2D viewMan2D, Poly3 poly, Vector3 point)
		{
			TextProperties textProperties = textLabelTool.TextProps;
			if (textProperties == null || viewMan2D == null)
			{
				return;
			}

			// cv1 and cv2 are the world-space images of the view's x and y unit steps, measured
			// from the mapped origin, so the box follows the view's orientation.
			Vector3 org = viewMan2D.ViewManCtoWC(Vector3.zeroVector);
			Vector3 cp2 = viewMan2D.ViewManCtoWC(Vector3.unitX);
			Vector3 cv2 = viewMan2D.ViewManCtoWC(Vector3.unitY) - org;
			Vector3 cv1 = cp2 - org;
			if (cv2 == null || cv1 == null)
			{
				return;
			}

			// Each branch appends the box corners, and most end back at point to close the outline
			// at the anchor. Example, Left/Bottom with cv1 = (1,0,0), cv2 = (0,1,0) and both
			// extents 0.1: P+(0,0.1), P+(0.1,0.1), P+(0.1,0), P.
			if (textProperties.TextData.HAlign == HAlignment.Left)
			{
				if (textProperties.TextData.VAlign == VAlignment.Bottom)
				{
					poly.Points.Add(point + cv2 * textWidth);
					poly.Points.Add(point + cv1 * textHeight + cv2 * textWidth);
					poly.Points.Add(point + cv1 * textHeight);
					poly.Points.Add(point);
				}
				else if (textProperties.TextData.VAlign == VAlignment.Center)
				{
					poly.Points.Add(point + cv2 * (0.5 * textWidth));
					poly.Points.Add(point + cv1 * textHeight + cv2 * (0.5 * textWidth));
					poly.Points.Add(point + cv1 * textHeight - cv2 * (0.5 * textWidth));
					poly.Points.Add(point - cv2 * (0.5 * textWidth));
					poly.Points.Add(point);
				}
				else if (textProperties.TextData.VAlign == VAlignment.Top)
				{
					poly.Points.Add(point + cv1 * textHeight);
					poly.Points.Add(point + cv1 * textHeight - cv2 * textWidth);
					poly.Points.Add(point - cv2 * textWidth);
					poly.Points.Add(point);
				}
			}
			else if (textProperties.TextData.HAlign == HAlignment.Center)
			{
				if (textProperties.TextData.VAlign == VAlignment.Top)
				{
					poly.Points.Add(point + cv1 * (0.5 * textHeight));
					poly.Points.Add(point + cv1 * (0.5 * textHeight) - cv2 * textWidth);
					poly.Points.Add(point - cv1 * (0.5 * textHeight) - cv2 * textWidth);
					poly.Points.Add(point - cv1 * (0.5 * textHeight));
					poly.Points.Add(point);
				}
				else if (textProperties.TextData.VAlign == VAlignment.Bottom)
				{
					poly.Points.Add(point - cv1 * (0.5 * textHeight));
					poly.Points.Add(point - cv1 * (0.5 * textHeight) + cv2 * textWidth);
					poly.Points.Add(point + cv1 * (0.5 * textHeight) + cv2 * textWidth);
					poly.Points.Add(point + cv1 * (0.5 * textHeight));
					poly.Points.Add(point);
				}
				else if (textProperties.TextData.VAlign == VAlignment.Center)
				{
					// The side of the centred box offset by -cv2 times half the width. The last
					// polyline edge runs from the final picked point to the pointer; where it
					// meets this side, the pointer vertex is replaced by the meeting point.
					Line3 movePerpendicular = new Line3(point - cv1 * (0.5 * textHeight) - cv2 * (0.5 * textWidth), 
							                            point + cv1 * (0.5 * textHeight) - cv2 * (0.5 * textWidth));
					IntersectionResult ir = new Line3(poly.GetEdge(poly.EdgeCount - 1)).Intersection(movePerpendicular);
					if (ir.IsIntersecting)
					{
						// end the leader line at the border of the label
						poly.Points.RemoveAt(poly.Points.Count - 1);
						poly.Points.Add(ir.Intersection3);
					}

					poly.Points.Add(point - cv1 * (0.5 * textHeight) - cv2 * (0.5 * textWidth));
					poly.Points.Add(point - cv1 * (0.5 * textHeight) + cv2 * (0.5 * textWidth));
					poly.Points.Add(point + cv1 * (0.5 * textHeight) + cv2 * (0.5 * textWidth));
					poly.Points.Add(point + cv1 * (0.5 * textHeight) - cv2 * (0.5 * textWidth));

					// The fourth corner is joined back to the border point only when an
					// intersection exists.
					if (ir.IsIntersecting)
					{
						poly.Points.Add(ir.Intersection3);
					}
				}
			}
			else if (textProperties.TextData.HAlign == HAlignment.Right)
			{
				if (textProperties.TextData.VAlign == VAlignment.Top)
				{
					poly.Points.Add(point - cv2 * textWidth);
					poly.Points.Add(point - cv1 * textHeight - cv2 * textWidth);
					poly.Points.Add(point - cv1 * textHeight);
					poly.Points.Add(point);
				}
				else if (textProperties.TextData.VAlign == VAlignment.Center)
				{
					poly.Points.Add(point - cv2 * (0.5 * textWidth));
					poly.Points.Add(point - cv1 * textHeight - cv2 * (0.5 * textWidth));
					poly.Points.Add(point - cv1 * textHeight + cv2 * (0.5 * textWidth));
					poly.Points.Add(point + cv2 * (0.5 * textWidth));
					poly.Points.Add(point);
				}
				else if (textProperties.TextData.VAlign == VAlignment.Bottom)
				{
					poly.Points.Add(point - cv1 * textHeight);
					poly.Points.Add(point - cv1 * textHeight + cv2 * textWidth);
					poly.Points.Add(point + cv2 * textWidth);
					poly.Points.Add(point);
				}
			}
		}

	}
}
