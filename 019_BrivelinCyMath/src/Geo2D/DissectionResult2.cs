using System;
using System.Collections.Generic;
using System.Drawing.Drawing2D;

using Cyg = Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D
{
	#region Class definition
	/// <summary>
	/// This class is a container for the result of a dissection of 2D shapes. The shapes can
	/// be:
	/// <list type="table">
	/// <item>Poly2 - Will be dissected into triangles, rectangles, trapezoids or polygons.</item>
	/// </list>
	/// </summary>
	/// <remarks>
	/// <para>
	/// This object can be used to store the result of a dissection. It stores
	/// the dissected shapes organized in lists of shapes.
	/// </para>
	/// <para>
	/// See, e.g., the Poly2 instance method for an example how this class can be used.
	/// </para>
	/// </remarks>
	#endregion // Class definition
	public class DissectionResult2 : ICloneable
	{
		#region Construction and Destruction

		/// <summary>
		/// Constructs the result of a dissection with empty facet lists.
		/// </summary>
		public DissectionResult2()
		{
			this.triangles = new Triangle2List();
			this.rectangles = new Rect2List();
			this.trapezoids = new Trapezoid2List();
			// Polygons stays null until a shape with other than 3 or 4 points is added, so callers
			// must check it for null.
			this.polygons = null;
		}

		/// <summary>
		/// Constructs the result of a dissection with the given list of polygons.
		/// </summary>
		public DissectionResult2(Poly2List polygonShapes)
		{
			this.triangles = new Triangle2List();
			this.rectangles = new Rect2List();
			this.trapezoids = new Trapezoid2List();
			this.polygons = null;

			#region Assign the polygon dissection
			#region Assinging the polygon lists
			// Shapes are sorted by their point count: 3 points give a triangle, 4 points give a
			// rectangle, trapezoid or two triangles, and any other count is kept as a polygon.
			foreach (Poly2 polyShape in polygonShapes)
			{
				if (polyShape.PointCount == 3)
				{
					#region Triangle
					// A 3-point polygon becomes a triangle whether or not it is flagged closed;
					// the open case builds the triangle from the first three points.
					if (polyShape.Closed)
					{
						this.triangles.Add(new Triangle2(polyShape));
					}
					else
					{
						// At this point, the polygon has NOT been closed explicitly
						this.triangles.Add(new Triangle2(
							polyShape.Points[0], polyShape.Points[1],
							polyShape.Points[2]));
					}
					#endregion // Triangle
				}
				else if (polyShape.PointCount == 4)
				{
					#region Rectangle or Trapezoid
					if (polyShape.IsRectangle)
					{
						#region Rectangle
						this.rectangles.Add(new Rect2(polyShape));
						#endregion // Rectangle
					}
					else
					{
						#region Trapezoid or Triangle
						// The name is misleading: when true it means "try it as a trapezoid". Only
						// closed four-point polygons are tried as trapezoids.
						bool addAsTriangle = polyShape.Closed;
						if (addAsTriangle)
						{
							Trapezoid2 trapezoid = new Trapezoid2(polyShape);
							if (trapezoid.IsValid)
							{
								this.trapezoids.Add(trapezoid);
							}
							else
							{
								// An invalid trapezoid falls through to the split into two
								// triangles below.
								addAsTriangle = false;
							}
						}
						if (!addAsTriangle)
						{
							// The quadrilateral is split along the diagonal from point 0 to point
							// 2, giving the triangles (0, 1, 2) and (2, 3, 0).
							this.triangles.Add(
								new Triangle2(polyShape.Points[0], polyShape.Points[1],
								polyShape.Points[2]));
							this.triangles.Add(
								new Triangle2(polyShape.Points[2], polyShape.Points[3],
								polyShape.Points[0]));
						}
						#endregion // Trapezoid or Triangle
					}
					#endregion // Rectangle or Trapezoid
				}
				else
				{
					if (this.polygons == null)
					{
						this.polygons = new Poly2List();
					}
					// The polygon is added by reference, not copied.
					this.polygons.Add(polyShape);
				}
			}
			#endregion // Assinging the polygon lists
			#endregion // Assign the polygon dissection
		}

		/// <summary>
		/// Copy constructor for making a deep copy form the given source.
		/// </summary>
		/// <param name="source">The object to be copied.</param>
		public DissectionResult2(DissectionResult2 source)
		{
			// The source's polygons may be null and are copied only when present; the tag is
			// copied by reference.
			this.triangles = source.triangles.Copy();
			this.rectangles = source.rectangles.Copy();
			this.trapezoids = source.trapezoids.Copy();
			if (source.polygons != null)
			{
				this.polygons = source.polygons.Copy();
			}
			else
			{
				this.polygons = null;
			}
			this.tag = source.tag;
		}
		#endregion // Construction and Destruction

		#region Properties

		/// <summary>
		/// Returns the list with triangles.
		/// </summary>
		public Triangle2List Triangles
		{
			get
			{
				return this.triangles;
			}
		}

		/// <summary>
		/// Returns the list with rectangles.
		/// </summary>
		public Rect2List Rectangles
		{
			get
			{
				return this.rectangles;
			}
		}

		/// <summary>
		/// Returns the list with trapezoids.
		/// </summary>
		public Trapezoid2List Trapezoids
		{
			get
			{
				return this.trapezoids;
			}
		}

		/// <summary>
		/// Returns the list of polygons contained in the result.
		/// </summary>
		public Poly2List Polygons
		{
			get
			{
				return this.polygons;
			}
		}

		/// <summary>
		/// Gets or sets the object that is associated with this result.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The tag can be used to retrieve the object that was dissected.
		/// For example, if a polygon is dissected then the tag may hold
		/// this polygon.
		/// </para>
		/// </remarks>
		public object Tag
		{
			get
			{
				return this.tag;
			}
			set
			{
				this.tag = value;
			}
		}
		#endregion // Properties

		#region Methods
		/// <summary>
		/// Optimize the result of the dissection.
		/// </summary>
		/// <remarks>
		/// <para>
		/// At the moment the following optimizations will be performed:
		/// </para>
		/// <para>
		/// 1) Extract all rectangles out of the open and closed triangle lists.
		/// 2) Merge all rectangles that are beside each other; e.g. Squares that
		/// are placed next to each other will be united to bigger squares in
		/// order to save points in following process steps.
		/// </para>
		/// <para>
		/// IMPORTANT: IF YOU HAVE SEVERAL SHAPES THAT SHOULD BE COMBINED TO
		/// LARGER RECTANGLES THEY MUST BE IN ONE LIST, BECAUSE OTHERWISE ITS VERY
		/// PROBABLE THAT NO RECTANGLES CAN BE COMBINED, BECAUSE ONLY SHAPES WITHIN
		/// A LIST ARE TAKEN IN THE OPTIMIZATION PROCESS.
		/// </para>
		/// </remarks>
		public void Optimize()
		{
			/// Extract rectangles out of the triangle list
			Rect2List rList = this.triangles.ExtractRectangles();
			
			/// Add them to the rectangle list only if we extracted some.			
			if ((rList != null) && (rList.Count > 0))
			{
				// The extracted rectangles are added before the combining step so that they take
				// part in it.
				this.rectangles.AddRange(rList);
			}

			/// Combine identical rectangles that are beside each other.
			this.rectangles.CombineRectangles();
		}
		
		/// <summary>
		/// Translates the data of this facet with the given vector.
		/// </summary>
		public void Translate(Vector2 translation)
		{
			// Translate the triangles...
			foreach (Triangle2 triangle in this.triangles)
			{
				// The polygons list is not translated, and neither is it rotated in Rotate below.
				triangle.Translate(translation);
			}
			// ... the rectangles ...
			foreach (Rect2 rect in this.rectangles)
			{
				rect.Translate(translation);
			}
			// ... the trapezoids ...
			foreach (Trapezoid2 trapezoid in this.trapezoids)
			{
				trapezoid.Translate(translation);
			}
		}
		
		/// <summary>
		/// Rotates the data of this object.
		/// </summary>
		public void Rotate(Vector2 center, double angle)
		{
			// Rotate the triangles...
			foreach (Triangle2 triangle in this.triangles)
			{
				triangle.Rotate(center, angle);
			}
			// ... the rectangles ...
			foreach (Rect2 rect in this.rectangles)
			{
				rect.Rotate(center, angle);
			}
			// ... the trapezoids ...
			foreach (Trapezoid2 trapezoid in this.trapezoids)
			{
				trapezoid.Rotate(center, angle);
			}
		}

		#region Equal stuff
		/// <summary>
		/// Equality test for objects.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null)
			{
				return false;
			}
			DissectionResult2 right = obj as DissectionResult2;
			if (right != null)
			{
				// For each facet list, two results count as equal when the lists have the same
				// count and nearly the same total area; the facets' positions are not compared.
				bool areFacetsEqual1 = false;
				if (this.triangles.Count == right.triangles.Count)
				{
					areFacetsEqual1 = Util.NearEqual(this.triangles.Area, right.triangles.Area);
				}
				bool areFacetsEqual2 = false;
				if (this.rectangles.Count == right.rectangles.Count)
				{
					areFacetsEqual2 = Util.NearEqual(this.rectangles.Area, right.rectangles.Area);
				}
				bool areFacetsEqual3 = false;
				if (this.trapezoids.Count == right.trapezoids.Count)
				{
					areFacetsEqual3 = Util.NearEqual(this.trapezoids.Area, right.trapezoids.Area);
				}
				// The non-short-circuit & is used here; because all three values are plain
				// booleans, the result is the same as with &&.
				return areFacetsEqual1 & areFacetsEqual2 & areFacetsEqual3;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Hash code function.
		/// </summary>
		public override int GetHashCode()
		{
			// The hash uses only the list counts, since areas are compared with a tolerance.
			return this.triangles.Count ^ (this.rectangles.Count << 10)
				^ (this.trapezoids.Count << 20);
		}

		///	<summary>
		/// ToString for debugging reasons.
		///	</summary>
		public override string ToString()
		{
			#region String buildung
			return String.Format(@"Number of triangles: {0} - Number of rectangles: {1} - Number of trapezoids: {2} ",
				this.triangles.Count, this.rectangles.Count, this.trapezoids.Count);
			#endregion // String buildup
		}
		#endregion // Equal stuff

		#region TMP equal and == stuff
		/// <summary>
		/// Returns whether the given objects are equal.
		/// </summary>
		/// <param name="left">
		/// Left object.
		/// </param>
		/// <param name="right">
		/// Right object.
		/// </param>
		/// <returns>
		/// True if the objects are equal, false otherwise.
		/// </returns>
		public static bool operator == (DissectionResult2 left, DissectionResult2 right)
		{
			// The casts to object below avoid calling this operator again, which would recurse.
			if (Object.ReferenceEquals(left, right))
			{
				return true;
			}
			if (((object)left == null) || ((object)right == null))
			{
				return false;
			}
			return left.Equals(right);
		}

		/// <summary>
		/// Returns whether the given objects are different.
		/// </summary>
		/// <param name="left">
		/// Left object.
		/// </param>
		/// <param name="right">
		/// Right object.
		/// </param>
		/// <returns>
		/// True if the objects are unequal, false otherwise.
		/// </returns>
		public static bool operator != (DissectionResult2 left, DissectionResult2 right)
		{
			return !(left == right);
		}
		#endregion // TMP equal and == stuff

		#endregion // Methods

		#region ICloneable, ICopyable implementation
		/// <summary>
		/// Creates a deep copy of the dissection result.
		/// </summary>
		public object Clone()
		{
			return new DissectionResult2(this);
		}
		#endregion // ICloneble, ICopyable implementation

		#region Member data
		private Triangle2List triangles;
		private Rect2List rectangles;
		private Trapezoid2List trapezoids;
		private Poly2List polygons;
		private object tag;
		#endregion // Member data
	}
} // namespace Brivelin.CyMath.Geo2D
