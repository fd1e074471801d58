using System;

using Brivelin.PrilaZo;
using Geo2D=Brivelin.CyMath.Geo2D;
using C=Brivelin.CyMath.Collections;

namespace Brivelin.CyMath.Geo3D
{
	/// <summary>
	/// Result of a dissection into triangles, rectangles, trapezoids
	/// and optional polygons in 3d space.
	/// </summary>
	public class DissectionResult3 : ICloneable
	{
		/// <summary>
		/// List of triangles
		/// </summary>
		private C.Triangle3List triangleList;

		/// <summary>
		/// List of rectangles
		/// </summary>
		private C.Rect3List rectList;

		/// <summary>
		/// List of trapezoids
		/// </summary>
		private C.Trapezoid3List trapezoidList;

		/// <summary>
		/// List of polygons
		/// </summary>
		private C.Poly3List polyList;

		/// <summary>
		/// Optional tag.
		/// Users can store any reference here, it is ignored by all globally called methods.
		/// </summary>
		private object tag;

		/// <summary>
		/// Default constructor
		/// </summary>
		public DissectionResult3()
		{
			this.triangleList = new C.Triangle3List();
			this.rectList = new C.Rect3List();
			this.trapezoidList = new C.Trapezoid3List();
			// The polygon list is null rather than empty when there are no polygons; callers must
			// check for null.
			this.polyList = null;
		} // DissectionResult3()

		/// <summary>
		/// Initializing constructor. Converts 2d dissection results to a 3d dissection
		/// result. For this the matrix is used to convert the 2d-list to a 3d-list.
		/// </summary>
		/// <param name="result">2d-dissection result</param>
		/// <param name="transformation">transformation matrix</param>
		public DissectionResult3(
			Geo2D.DissectionResult2 result,
			Matrix4 transformation)
		{
			// init triangles
			this.triangleList = new C.Triangle3List(result.Triangles.Count);

			foreach(Geo2D.Triangle2 t in result.Triangles)
			{
				Triangle3 t3 = new Triangle3(t);
				// Each shape is transformed after conversion, so the matrix is applied to the 3D
				// copy and not to the 2D input.
				t3.Transform(transformation);
				this.triangleList.Add(t3);
			} // foreach

			// init rectangles
			this.rectList = new C.Rect3List(result.Rectangles.Count);

			foreach(Geo2D.Rect2 r in result.Rectangles)
			{
				Rect3 r3 = new Rect3(r);
				r3.Transform(transformation);
				this.rectList.Add(r3);
			} // foreach

			// init trapezoids
			this.trapezoidList = new C.Trapezoid3List(result.Trapezoids.Count);
			
			foreach(Geo2D.Trapezoid2 t in result.Trapezoids)
			{
				Trapezoid3 t3 = new Trapezoid3(t);
				t3.Transform(transformation);
				this.trapezoidList.Add(t3);
			} // foreach

			// polygons are optional
			if(result.Polygons != null)
			{
				this.polyList = new C.Poly3List(result.Polygons.Count);

				foreach(Geo2D.Poly2 p in result.Polygons)
				{
					Poly3 p3 = new Poly3(p);
					p3.Transform(transformation);
					this.polyList.Add(p3);
				} // foreach
			} // if result.Polygons != null
		} // DissectionResult3(result, transf)

		/// <summary>
		/// Explicit copy constructor.
		/// Copies all values from source to the new instance.
		/// The tag reference is passed unchanged.
		/// </summary>
		/// <param name="source">Source to copy from</param>
		public DissectionResult3(DissectionResult3 source)
		{
			// Lists are copied, but the tag is shared by reference with the source.
			this.triangleList = source.triangleList.Copy();
			this.rectList = source.rectList.Copy();
			this.trapezoidList = source.trapezoidList.Copy();
			
			// A null polygon list stays null so the optional state survives the copy.
			if(source.polyList != null)
			{
				this.polyList = source.polyList.Copy();
			}
			else
			{
				this.polyList = null;
			}

			// source tag is just passed
			this.tag = source.tag;
		} // DissectionResult(source)

		/// <summary>
		/// Access to the triangles.
		/// </summary>
		public C.Triangle3List Triangles
		{
			get {return this.triangleList;}
		} // Triangles

		/// <summary>
		/// Access to the rectangles.
		/// </summary>
		public C.Rect3List Rectangles
		{
			get {return this.rectList;}
		} // Rectangles

		/// <summary>
		/// Access to the trapezoids.
		/// </summary>
		public C.Trapezoid3List Trapezoids
		{
			get {return this.trapezoidList;}
		} // Trapezoids

		/// <summary>
		/// Access to the optional polygons.
		/// </summary>
		public C.Poly3List Polygons
		{
			get {return this.polyList;}
		} // Polygons

		/// <summary>
		/// Optional tag.
		/// Users can store any reference here, it is ignored by all globally called methods.
		/// </summary>
		public object Tag
		{
			get {return this.tag;}
			set {this.tag = value;}
		} // Tag

		/// <summary>
		/// Creates polygons out of the triangles, rectangles and trapezoids.
		/// The result is a 3d-polylist, with the triangles/rectangles/trapezoids converted to polygons.
		/// </summary>
		/// <returns>Polylist as combination of all 3d-triangles/rect/trapezoids</returns>
		public C.Poly3List CreatePolygons()
		{
			// Polygons stored in polyList are not included, only those built from triangles,
			// rectangles and trapezoids.
			C.Poly3List list = new C.Poly3List(this.triangleList.Count
				+ this.rectList.Count
				+ this.trapezoidList.Count);

			foreach (Triangle3 t in this.triangleList)
			{
				list.Add(t.CreatePolygon());
			} // foreach

			foreach (Rect3 r in this.rectList)
			{
				Poly3 p = r.CreatePolygon();
				list.Add(p);
			} // foreach

			foreach (Trapezoid3 t in this.trapezoidList)
			{
				Poly3 p = t.CreatePolygon();
				list.Add(p);
			} // foreach

			return list;
		} // CreatePolylist()

		#region Object overrides

		/// <summary>
		/// Checks whether the target is a DissectionResult3 instance with the same counts
		/// and nearly equal areas as this object.
		/// </summary>
		public override bool Equals(object obj)
		{
			if(obj == null)
			{
				return false;
			}

			DissectionResult3 target = obj as DissectionResult3;

			if(target != null)
			{
				bool b1 = false;

				// Each kind matches only if counts are equal and total areas are nearly equal;
				// polygons and tag are ignored.
				if(this.triangleList.Count == target.triangleList.Count)
				{
					b1 = Util.NearEqual(this.triangleList.Area,target.triangleList.Area);
				}

				bool b2 = false;

				if(this.rectList.Count == target.rectList.Count)
				{
					b2 = Util.NearEqual(this.rectList.Area,target.rectList.Area);
				}

				bool b3 = false;

				if(this.trapezoidList.Count == target.trapezoidList.Count)
				{
					b3 = Util.NearEqual(this.trapezoidList.Area,target.trapezoidList.Area);
				}

				return b1 && b2 && b3;
			}
			else
			{
				return false;
			}
		} // Equals(obj)

		/// <summary>
		/// Get hashcode based on triangle, rect and trapezoid list
		/// </summary>
		/// <returns>The composed hash code</returns>
		public override int GetHashCode()
		{
			// The hash uses only the list counts, since areas are compared with a tolerance.
			return triangleList.Count
				^ (rectList.Count << 10)
				^ (trapezoidList.Count << 20);
		} // GetHashCode

		/// <summary>
		/// Overridden. 
		/// Returns the number of triangles, rectangles and trapezoids.
		/// </summary>
		/// <returns>Dump as a string</returns>
		public override string ToString()
		{
			return string.Format(A.QW.L(3764),
				this.triangleList.Count,this.rectList.Count,this.trapezoidList.Count);
		} // ToString()

		/// <summary>
		/// Operator ==. 
		/// </summary>
		/// <param name="left">Lefthand target</param>
		/// <param name="right">Righthand target</param>
		/// <returns>True if the objects equal each other, false otherwise</returns>
		public static bool operator ==(DissectionResult3 left, DissectionResult3 right)
		{
			// Casts to object avoid calling this operator recursively and handle both sides being
			// null.
			if((object) left == (object) right)
			{ 
				return true; 
			}

			// If one is null, but not both, return false.
			if(((object) left == null) || ((object) right == null))
			{ 
				return false; 
			}

			return left.Equals(right);
		} // Operator ==

		/// <summary>
		/// Operator !=. 
		/// </summary>
		/// <param name="left">Lefthand target</param>
		/// <param name="right">Righthand target</param>
		/// <returns>True if the objects doesn't equal each other, otherwise false</returns>
		public static bool operator !=(DissectionResult3 left, DissectionResult3 right)
		{
			return !(left == right);
		} // operator !=

		#endregion

		#region ICloneable Members

		/// <summary>
		/// Performs a copy of this instance.
		/// </summary>
		/// <returns>Created instance</returns>
		public object Clone()
		{
			return new DissectionResult3(this);
		} // Clone()

		#endregion

	} // class DissectionResult3
} // namespace Brivelin.CyMath.Geo3D
