/*
 * Static helpers for the section-pair sketches. They mirror the x coordinates of points, polygons
 * and lines about a position, and build small marker shapes: a drill hole, a drill side view and a
 * double arrow. They also add length, height and angle dimensions to a SketchDynamic, and look up
 * sketch polygons by the object stored in the Tag of their first point. The mirroring helpers
 * change the passed geometry in place, so callers see their own objects modified. The lookups
 * return null when nothing matches, and they report exceptions through Globals.ShowError instead
 * of throwing.
 */
using System;


using System.Windows.Forms;

using Brivelin.CyMath;

using Brivelin.CyMath.Collections;

using Brivelin.CyMath.Geo2D;

using Brivelin.CyMath.Geo3D;

using Brivelin.CyGUI.Sketches;

namespace Brivelin.AECPlus.BatiRoof.SectionPair
{
	public class PairMath
	{
		public PairMath()
		{
		}

		/// <summary>
		/// Without mirroring the value is shifted by dPos; with mirroring it is reflected as dPos -
		/// dValue. For dPos = 10 and dValue = 3 this gives 13 or 7.
		/// </summary>
		public static double MirroringHor(bool mirroring, double dPos, double dValue)
		{
			if(!mirroring) 
				return dValue + dPos;
			else
				return dPos - dValue;
		}

		/// <summary>
		/// Rewrites the x of every point in place through the scalar overload; a null polygon is
		/// ignored.
		/// </summary>
		public static void MirroringHor(bool mirroring, double dPos, Poly2 poly) 
		{
			if(poly==null)
				return;

			foreach(Vector2 vector in poly.Points) 
			{
				vector.x = MirroringHor(mirroring, dPos, vector.x);
			}
		}

		/// <summary>
		/// Applies the scalar overload to every point of every polygon in the list, in place.
		/// </summary>
		public static void MirroringHor(bool mirroring, double dPos, Poly2List polys) 
		{
			if(polys==null)
				return;

			foreach(Poly2 poly in polys) 
			{
				foreach(Vector2 vector in poly.Points) 
				{
					vector.x = MirroringHor(mirroring, dPos, vector.x);
				}
			}
		}

		public static void MirroringHor(bool mirroring, double dPos, Vector2 point) 
		{
			if(point == null)
				return;

			point.x = MirroringHor(mirroring, dPos, point.x);
		}

		 /// <summary>
		 /// Only a mirrored line is changed: both endpoints are reflected about dPos in place, and
		 /// with mirroring off the line keeps its coordinates.
		 /// </summary>
		 public static void MirroringHor(bool mirroring, double dPos, Line2 line) 
		{
			if(line == null) 
				return;

			if(!mirroring)
				return;

			MirroringHor(true, dPos, line.p1);
			MirroringHor(true, dPos, line.p2);
		}

		/// <summary>
		/// Lifts each point to 3D, applies the matrix as a point transform and copies the 2D values
		/// of the result back into the same point, so the polygon is changed in place.
		/// </summary>
		public static void TransformPoly3(Matrix34 M, Poly2 p) 
		{
			foreach(Vector2 point in p.Points) 
			{
				Vector3 point3 = M.MultPoint(new Vector3(point));
				point.CopyValuesFrom(new Vector2(point3));
			}
		}

		/// <summary>
		/// The outline of a drill hole of the given diameter, centred on the origin.
		/// </summary>
		public static Poly2List CreateDrillCircle(double diameter)
		{
			Poly2List polys = new Poly2List();
			polys.Add(new Circle2(new Vector2(0, 0), diameter * 0.5).Discretize());
			return polys;
		}

		/// <summary>
		/// Builds the sketch coordinates for the drilling shape.
		/// </summary>
		public static Poly2 CreateDrillSideView (double length, double angle)
		{	
			Poly2 poly = new Poly2();
			// half sets the size of the short strokes at both ends of the shaft.
			double half  = 0.05;

			//build the polygon
			int nr0 = poly.Points.Add(new Vector2(0, 0));
			// The outline runs up the shaft and out along each of three strokes above the tip,
			// returning to the tip after each, so the strokes are traced without enclosing an
			// area.
			int nr1 = poly.Points.Add(new Vector2(0, length));
			int nr2 = poly.Points.Add(new Vector2(-half, length + half));

			int nr3 = poly.Points.Add(new Vector2(0, length));
			int nr4 = poly.Points.Add(new Vector2( half, length + half));

			int nr5 = poly.Points.Add(new Vector2(0, length));
			int nr6 = poly.Points.Add(new Vector2(0, length + half));

			//back
			int nr7 = poly.Points.Add(new Vector2(0, 0));
			int nr8 = poly.Points.Add(new Vector2(-half, - half));
					
			int nr9 = poly.Points.Add(new Vector2(0, 0));
			int nr10= poly.Points.Add(new Vector2(half, - half));

			int nr11 = poly.Points.Add(new Vector2(0, 0));
			int nr12 = poly.Points.Add(new Vector2(0, - half));

			poly.Closed = true;

			// The finished shape is turned by angle only after all points are placed along the y
			// axis.
			poly.Rotate(angle);
			return poly;
		}

		/// <summary>
		///geometry of the icon
		///        x
		///		 *  |
		///		 *  |
		///	 xxxxkk*xxxxx
		///	 xxxx  xxxxxx
		///	 xxxxxxxxxxxx
		///	 xxxxxxxxxxxx
		///	 xxxxxxxxxxxx
		///	 xxxxkk**xxxx
		///	 *    *
		///	 * ***
		///	    *
		/// </summary>
		public static Poly2 CreateDoubleArrow (Vector2 center)
		{
			// A pitch of -90 degrees makes the rotation in the other overload -(-90) - 90 = 0
			// degrees, so this arrow stays vertical.
			return CreateDoubleArrow (center, -Util.DegreesToRadians(90));
		}

		/// <summary>
		/// Ten points trace a vertical arrow 2.5 long centred on center: a shaft 0.2 wide between y
		/// - 0.5 and y + 0.5, and heads 0.5 wide with tips at y ± 1.25. It is then turned about
		/// center by -pitch minus 90 degrees, with pitch in radians.
		/// </summary>
		public static Poly2 CreateDoubleArrow (Vector2 center, double pitch)
		{	
			Poly2 poly = new Poly2();
			int nr0 = poly.Points.Add(new Vector2(center.x, center.y - 1.25));
			int nr1 = poly.Points.Add(new Vector2(center.x - 0.25, center.y - 0.5));
			int nr2 = poly.Points.Add(new Vector2(center.x - 0.1, center.y - 0.5));
			int nr3 = poly.Points.Add(new Vector2(center.x - 0.1, center.y + 0.5));
			int nr4 = poly.Points.Add(new Vector2(center.x - 0.25, center.y + 0.5));
			int nr5 = poly.Points.Add(new Vector2(center.x, center.y + 1.25));
			int nr6 = poly.Points.Add(new Vector2(center.x + 0.25, center.y + 0.5));
			int nr7 = poly.Points.Add(new Vector2(center.x + 0.1, center.y + 0.5));
			int nr8 = poly.Points.Add(new Vector2(center.x + 0.1, center.y - 0.5));
			int nr9 = poly.Points.Add(new Vector2(center.x + 0.25, center.y - 0.5));
			poly.Closed = true;

			poly.Rotate(center, -pitch - Util.DegreesToRadians(90));
			return poly;
		}


		/// <summary>
		/// Mirrors center.x in place, so the caller's point is changed, then builds the detail view
		/// at that point with a fixed width of 0.75 and invalidates it.
		/// </summary>
		public static void UpdateSketchDetail(SketchDynamic parentSketch, SketchDetails detail, Section sec, Vector2 center)
		{
			center.x = MirroringHor(sec.Mirroring, sec.MirrorPosition, center.x);
			double dWidth = 0.75; 


			detail.CreateView(parentSketch, center, dWidth);
			detail.Invalidate();
		}

		
		public static void DrawMeasureLength(SketchDynamic sketch, Line2 measureLine, double distance, bool mirroring, Control control)
		{
			if(measureLine.Length<0.00001) //vermeide division by null, wenn die länge des messobjektes zu klein ist
				return;

			// The dimension line is offset by -distance, or by +distance when mirrored, so it lies
			// on the other side of the measured line.
			if(!mirroring)
				measureLine = measureLine.CreateParallel(-distance);
			else
				measureLine = measureLine.CreateParallel(distance); 

			SketchMeasureLength measure = new SketchMeasureLength(sketch, measureLine, 0);
			int ret = sketch.AddPrimitive(measure, control);
		}
		public static void DrawMeasureLength(SketchDynamic sketch, Line2 measureLine, double distance, bool mirroring)
		{
			DrawMeasureLength(sketch, measureLine, distance, mirroring, null);
		}

		public static void DrawMeasureHeight(SketchDynamic sketch, Vector2 measurePoint, double distance, bool mirroring, MoveDirection move, Control control)
		{
			Line2 measureLine;
			SketchMeasureHeight measure;

			// Builds a vertical dimension from y = 0 up to the point's height, placed distance to
			// the left of the point, or distance to the right when mirrored.
			if(!mirroring) 
			{
				measureLine = new Line2(new Vector2(measurePoint.x-distance, 0.0), new Vector2(measurePoint.x-distance, measurePoint.y));
				measure = new SketchMeasureHeight(sketch, measureLine, move);
			}
			else 
			{
				// Mirroring swaps the side, so inside (Right, towards the ridge) and outside
				// (Left) are swapped to keep the dimension on the same visual side.
				if(move == MoveDirection.Right)
					move = MoveDirection.Left;
				else
					move = MoveDirection.Right;

				measureLine = new Line2(new Vector2(measurePoint.x+distance, 0.0), new Vector2(measurePoint.x+distance, measurePoint.y));
				measure = new SketchMeasureHeight(sketch, measureLine, move);
			}
			measure.Detailed = true;
			sketch.AddPrimitive(measure, control);
		}
		public static void DrawMeasureHeight(SketchDynamic sketch, Vector2 measurePoint, double distance, bool mirroring, MoveDirection move)
		{
			DrawMeasureHeight(sketch, measurePoint, distance, mirroring, move, null);
		}

		public static void DrawMeasureAngel(SketchDynamic sketch, double pitch, double rot, Vector2 position, Control control)
		{
			SketchMeasureAngle measure = new SketchMeasureAngle(sketch, position, pitch);
			// rot arrives in radians and is stored in degrees; pitch is passed on unchanged.
			measure.Rotation = Util.RadiansToDegrees(rot);
			sketch.AddPrimitive(measure, control);
		}
		public static void DrawMeasureAngel(SketchDynamic sketch, double pitch, double rot, Vector2 position)
		{
			DrawMeasureAngel(sketch, pitch, rot, position, null);
		}


		/// <summary>
		/// Returns the first polygon primitive whose first point's Tag equals objTyp, as decided by
		/// the Tag's own Equals; empty and untagged polygons are skipped. Null means no match, or
		/// an exception that has already been shown.
		/// </summary>
		public static Poly2 FindPolygonInSketchBase(SketchDynamic sketch, object objTyp)
		{
			SketchItemList sketchItems;
			Poly2 poly;


			try
			{
				sketchItems = sketch.GetPrimitives();
				for (int i=0; i < sketchItems.Count; i++)
				{
					if (sketchItems[i].Element is SketchPolygon)
					{
					
						poly = (sketchItems[i].Element as SketchPolygon).Polygon;
						if (poly.Points.Count > 0)
						{
							if (poly.Points[0].Tag != null)
							{
								if ((poly.Points[0].Tag).Equals(objTyp))
								{
									return poly;
								}
							}
						}
					}
				}
				return null;
			}
			catch (Exception err)
			{
				Globals.ShowError(err);
				return null;
			}
		}

		public static Poly2 FindPolygonInSketch(SketchDynamic sketch, Brivelin.CyAEC.Elements.Roof.TemplatePurlin pur)
		{
			return FindPolygonInSketchBase(sketch, pur);
		}
		

		public static Poly2 FindPolygonInSketch(SketchDynamic sketch, Crease crease)
		{
			return FindPolygonInSketchBase(sketch, crease);
		}

		public static Poly2 FindPolygonInSketch(SketchDynamic sketch, ProjectionEdge edge)
		{
			return FindPolygonInSketchBase(sketch, edge);
		}

		public static Poly2 FindPolygonInSketch(SketchDynamic sketch, Battens batt, int battenIndex)
		{
  			Poly2 poly;

			try
			{

				// An index outside 0 to NumBricks + 2 falls back to 0, which selects the first
				// polygon tagged with these battens.
				if (battenIndex < 0 || battenIndex > batt.NumBricks +2)
					battenIndex = 0;
				
				SketchItemList sketchItems = sketch.GetPrimitives();
				for (int i=0; i < sketchItems.Count; i++)
				{
					if (sketchItems[i].Element is SketchPolygon)
					{
			
						poly = (sketchItems[i].Element as SketchPolygon).Polygon;
						if (poly.Points.Count > 0)
						{
							// The battens are matched with ==, and the polygon returned is the one
							// battenIndex items after this first tagged polygon, so the items of
							// one battens object are read as a consecutive run.
							if ((poly.Points[0].Tag as Battens) == batt)
							{
								if (sketchItems[i+battenIndex].Element is SketchPolygon)
									return (sketchItems[i+battenIndex].Element as SketchPolygon).Polygon;
							}
						}
					}
				}
				return null;
			}
			catch (Exception err)
			{
				Globals.ShowError(err);
				return null;
			}
		}

		
		public static Poly2 FindPolygonInSketch(SketchDynamic sketch, TiePiece tiepiece)
		{
			return FindPolygonInSketchBase(sketch, tiepiece);
		}
		
		public static double GetMeasureFaktor(double dWidth)
		{
			// Widths above 8 scale dimensions proportionally, for example 12 gives 1.5; up to 8
			// the factor stays 1.
			if(dWidth>8)
				return dWidth/8;//double size
			else
				return 1;//normal size
		}
	}
}
