/*
 * Draws the 2D rubber-band preview for an arc tool while the user picks points. It reads the
 * points already placed on the ToolArc and the current cursor point, and builds a circle, ellipse
 * or arc according to the tool's ArcType. The shape is discretized into the cursor's line buffer
 * and drawn by the base Cursor. The shape lies in the plane whose normal is the Z axis of the
 * start view's 2D transform, or of an identity matrix when that view has no 2D view manager.
 * Nothing is drawn in non-2D views or before the first point is placed.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Cursors
{
	public class CursorArc : Cursor
	{
		public CursorArc(Tool Tool) : base(Tool)
		{
		}

		public override void Draw(System.Drawing.Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			ViewMap2D viewMap2D = viewMap as ViewMap2D;
			// Only 2D view maps get a preview; any other map returns before anything is cleared or
			// drawn.
			if (viewMap2D == null)
			{
				return;
			}
			viewMap.WCtoDC(point);
			// Lines from the previous mouse position are dropped so each call shows only the
			// current shape.
			Lines3DClear();
			ToolArc tool = this.Tool as ToolArc;
			if (tool != null && tool.Count > 0)
			{
				// With this identity default, the plane normal is the world Z axis when the start
				// view has no 2D view manager.
				Matrix4 matrix4_0 = new Matrix4();
				matrix4_0.InitIdentity();
				ViewMan2D viewMan2D = tool.StartViewMap.ViewMan as ViewMan2D;
				if (viewMan2D != null)
				{
					matrix4_0 = viewMan2D.Transform;
				}
				switch (tool.Type)
				{
					case ToolArc.ArcType.ThreePoints:
					{
						if (tool.Count == 1)
						{
							// With one point placed, the first point and the cursor are the ends
							// of a diameter; points (0,0) and (4,0) give center (2,0) and radius
							// 2.
							double distanceTo = tool.Points[0].GetDistanceTo(point) / 2;
							Lines3DAddPoly(new Circle3(tool.Points[0].MidPoint(point), distanceTo, matrix4_0.ZAxis).Discretize());
							// The polyline is built at absolute positions, and the base draw is
							// passed the zero vector rather than the cursor point.
							base.Draw(graphics, viewMap, Vector3.zeroVector);
						}
						if (tool.Count == 2)
						{
							// All three points are mapped into view-manager 2D coordinates so the
							// center is found in the view plane, then mapped back to world
							// coordinates for the arc.
							Vector2 vector = viewMap2D.WorldCtoViewManC(tool.Points[0]);
							Vector2 vector2 = viewMap2D.WorldCtoViewManC(tool.Points[1]);
							Vector2 vector3 = viewMap2D.WorldCtoViewManC(point);
							// The side of the chord from the first to the second point on which
							// the cursor lies sets the arc's direction. On the left it runs from
							// the second point to the first; otherwise it runs from the first to
							// the second.
							bool flag = vector3.OnLeftSide(vector, vector2);
							Vector2 centerFromThreePoints = ToolCircle.GetCenterFromThreePoints(vector, vector2, vector3);
							// When no center is returned, nothing is drawn for this mouse
							// position.
							if (centerFromThreePoints != null)
							{
								double distanceTo2 = centerFromThreePoints.GetDistanceTo(vector);
								double distanceTo3 = centerFromThreePoints.GetDistanceTo(vector2);
								Vector3 point2 = viewMap2D.ViewManCtoWorldC(centerFromThreePoints);
								Vector3 vector4 = viewMap2D.ViewManCtoWorldC(vector);
								Vector3 vector5 = viewMap2D.ViewManCtoWorldC(vector2);
								Poly3 poly = flag ? new Arc3(point2, distanceTo2, distanceTo3, vector5, vector4, matrix4_0.ZAxis).Discretize(false) : new Arc3(point2, distanceTo2, distanceTo3, vector4, vector5, matrix4_0.ZAxis).Discretize(false);
								Lines3DAddPoly(poly);
								base.Draw(graphics, viewMap, Vector3.zeroVector);
							}
						}
						return;
					}
					case ToolArc.ArcType.ThreePointsRadius:
					{
						if (tool.Count == 1)
						{
							// ArcCircle chooses a circle centered on the first point, reaching to
							// the cursor, instead of an axis-aligned ellipse.
							if (tool.ArcCircle)
							{
								double distanceTo4 = tool.Points[0].GetDistanceTo(point);
								Poly3 poly2 = new Circle3(tool.Points[0], distanceTo4, matrix4_0.ZAxis).Discretize();
								Lines3DAddPoly(poly2);
								base.Draw(graphics, viewMap, Vector3.zeroVector);
							}
							else
							{
								// Both points are transformed by the view matrix so the ellipse
								// radii are measured along view axes; a center at (0,0) and a
								// cursor at (3,-2) give radii 3 and 2.
								Vector3 vector6 = tool.Points[0].Transformed(matrix4_0);
								Vector3 vector7 = point.Transformed(matrix4_0);
								double radiusX = Util.Abs(vector7.x - vector6.x);
								double radiusY = Util.Abs(vector7.y - vector6.y);
								Poly3 poly3 = new Ellipse3(tool.Points[0], radiusX, radiusY, matrix4_0.ZAxis).Discretize();
								Lines3DAddPoly(poly3);
								base.Draw(graphics, viewMap, Vector3.zeroVector);
							}
						}
						else if (tool.ArcCircle)
						{
							double distanceTo5 = tool.Points[0].GetDistanceTo(tool.Points[1]);
							// The second point fixes the radius, and the arc runs from the second
							// point to the cursor.
							Poly3 poly4 = new Arc3(tool.Points[0], distanceTo5, distanceTo5, tool.Points[1], point, matrix4_0.ZAxis).Discretize(false);
							Lines3DAddPoly(poly4);
							base.Draw(graphics, viewMap, Vector3.zeroVector);
						}
						else
						{
							// The elliptical arc takes the distance to the second point and the
							// distance to the cursor as its two radii, and runs from the cursor to
							// the second point.
							double distanceTo7 = tool.Points[0].GetDistanceTo(tool.Points[1]);
							double distanceTo8 = tool.Points[0].GetDistanceTo(point);
							Poly3 poly5 = new Arc3(tool.Points[0], distanceTo7, distanceTo8, point, tool.Points[1], matrix4_0.ZAxis).Discretize(false);
							Lines3DAddPoly(poly5);
							base.Draw(graphics, viewMap, Vector3.zeroVector);
						}
						return;
					}
					// Diameter mode leaves the switch and is handled below; any other arc type
					// draws nothing.
					case ToolArc.ArcType.ThreePointsDiameter:
						break;
					default:
						return;
				}
				// In diameter mode the first point and the cursor are opposite ends, so the center
				// is their midpoint.
				if (tool.Count == 1)
				{
					if (tool.ArcCircle)
					{
						// The radius is half the span; a distance of 6 gives radius 3.
						double num = 0.5*tool.Points[0].GetDistanceTo(point);
						Poly3 poly6 = new Circle3(tool.Points[0].MidPoint(point), num, matrix4_0.ZAxis).Discretize();
						Lines3DAddPoly(poly6);
						base.Draw(graphics, viewMap, Vector3.zeroVector);
					}
					else
					{
						// Radii are measured from the transformed midpoint, so each radius is half
						// the extent along that view axis.
						Vector3 vector8 = tool.Points[0].MidPoint(point).Transformed(matrix4_0);
						Vector3 vector9 = point.Transformed(matrix4_0);
						double radiusX2 = Util.Abs(vector9.x - vector8.x);
						double radiusY2 = Util.Abs(vector9.y - vector8.y);
						Poly3 poly7 = new Ellipse3(tool.Points[0].MidPoint(point), radiusX2, radiusY2, matrix4_0.ZAxis).Discretize();
						Lines3DAddPoly(poly7);
						base.Draw(graphics, viewMap, Vector3.zeroVector);
					}
				}
				else if (tool.ArcCircle)
				{
					// The arc lies on the circle whose diameter runs from the first to the second
					// point, and goes from the second point to the cursor.
					Vector3 center = tool.Points[0].MidPoint(tool.Points[1]);
					double num2 = 0.5*tool.Points[0].GetDistanceTo(tool.Points[1]);
					Poly3 poly8 = new Arc3(center, num2, num2, tool.Points[1], point, matrix4_0.ZAxis).Discretize(false);
					Lines3DAddPoly(poly8);
					base.Draw(graphics, viewMap, Vector3.zeroVector);
				}
				else
				{
					// The elliptical arc is centered on the first point, not on the midpoint, with
					// half of each distance as its radii.
					double num3 = 0.5*tool.Points[0].GetDistanceTo(tool.Points[1]);
					double num4 = 0.5*tool.Points[0].GetDistanceTo(point);
					Poly3 poly9 = new Arc3(tool.Points[0], num3, num4, point, tool.Points[1], matrix4_0.ZAxis).Discretize(false);
					Lines3DAddPoly(poly9);
					base.Draw(graphics, viewMap, Vector3.zeroVector);
				}
			}
		}
	}
}
