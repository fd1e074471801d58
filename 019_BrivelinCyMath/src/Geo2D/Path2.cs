/*
 * Describes a path as an origin plus a list of path elements, and turns it into a polygon by
 * starting a point list at the origin and letting each element append its points in turn. A closed
 * element (rectangle, circle, ellipse, shape, quadrangle or closed polygon) is accepted only on an
 * empty, open path and then closes it. Open elements (lines, arcs, open polygons) are appended
 * while the path is still open. Bounding box, center and current position are all derived from
 * that generated point list. Translate, Rotate and Transform move only the origin, while Scale
 * also scales every element.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D
{
	/// <summary>
	/// Contains the definition of a (not necessarily closed) path.
	/// </summary>
	[Serializable]
	public class Path2 : IGeo2D, ITransformable, ICloneable, ISerializable
	{
		/// <summary>
		/// The reference never changes, but its values are changed in place by the transforms,
		/// Clear and copying.
		/// </summary>
		private readonly Vector2 origin;
		private readonly PathElementList elements;
		private bool closed;

		public Path2()
		{
			origin		= new Vector2();
			elements	= new PathElementList();
		}
		public Path2(Vector2 origin)
		{
			// The values are copied, so later changes to the caller's vector do not move this
			// path.
			this.origin = new Vector2();
			this.origin.CopyValuesFrom(origin);

			elements = new PathElementList();
		}
		public Path2(Path2 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			origin = (Vector2)source.origin.Clone();
			elements = source.elements.Copy();
			closed = source.closed;
		}

		protected Path2(SerializationInfo info, StreamingContext context)
		{
			origin = (Vector2)info.GetValue("origin", typeof(Vector2));
			elements = (PathElementList)info.GetValue("elements", typeof(PathElementList));
			closed = (bool)info.GetValue("closed", typeof(bool));
		}

		#region Implement IGeo2D

		/// <summary>
		/// Only the origin is transformed and the elements are left unchanged. GetPolygon starts
		/// its point list at this origin.
		/// </summary>
		public void Transform(Matrix4 matrix)
		{
			origin.Transform(matrix);
		}

		public BBox2 GetBBox()
		{
			// A failed element makes GetPolygon return null. That case and an invalid polygon both
			// give an empty box.
			Poly2 poly = GetPolygon();

			// GetPolygon may return null when an element fails to add points; that is treated as
			// empty.
			if (poly == null || !poly.IsValid)
			{
				// Empty
				return new BBox2();
			}
			else
			{
				return poly.GetBBox();
			}
		}

		public void Translate(double dx, double dy)
		{
			origin.Translate(dx, dy);
		}

		public void Translate(Vector2 translation)
		{
			Translate(translation.x, translation.y);
		}

		public void Rotate(double angle)
		{
			Rotate(Vector2.zeroVector, angle);
		}

		public void Rotate(Vector2 center, double angle)
		{
			origin.Rotate(center, angle);
		}

		#endregion

		#region Implement ICloneable

		public virtual object Clone()
		{
			return new Path2(this);
		}

		#endregion

		public void CopyValuesTo(Path2 destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			// Without this early return, clearing destination.elements would empty the very list
			// about to be copied.
			if (destination == this)
			{
				return;
			}

			origin.CopyValuesTo(destination.origin);
			
			destination.elements.Clear();
			foreach (PathElement element in elements)
			{
				// Each element is cloned so that the two paths do not share element objects.
				PathElement pathElementCopy = (PathElement)element.Clone();

				destination.elements.Add(pathElementCopy);
			}

			destination.closed = closed;
		}
		public void CopyValuesFrom(Path2 source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			if (source == this)
			{
				return;
			}

			source.CopyValuesTo(this);
		}

		#region Implement ISerializable

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("origin", origin);
			info.AddValue("elements", elements);
			info.AddValue("closed", closed);
		}

		#endregion

		public bool IsEmpty
		{
			get
			{
				return elements.Count == 0;
			}
		}

		public bool IsClosedPolygon
		{
			get
			{
				// Only a single PathPoly element together with the closed flag counts. Rectangles,
				// circles and the like return false here.
				if (elements.Count == 1 && elements[0] is PathPoly)
				{
					return closed;
				}

				return false;
			}
		}

		public bool IsCircleOrEllipse
		{
			get
			{
				return elements.Count == 1 && (elements[0] is PathCircle || elements[0] is PathEllipse);
			}
		}

		public bool IsRectangle
		{
			get
			{
				return elements.Count == 1 && elements[0] is PathRect;
			}
		}

		public Vector2 Origin
		{
			get
			{
				return origin;
			}
		}

		public bool Closed
		{
			get
			{
				return closed;
			}
			set
			{
				closed = value;
			}
		}

		public void Clear()
		{
			origin.CopyValuesFrom(Vector2.zeroVector);
			elements.Clear();
			closed	= false;			
		}

		public void Scale(double sx, double sy)
		{
			// A scale of about 1 on both axes is skipped, which leaves the origin and elements
			// untouched.
			if (Util.NearEqual(sx, 1.0) && Util.NearEqual(sy, 1.0))
			{
				return;
			}

			origin.x *= sx;
			origin.y *= sy;

			foreach (PathElement element in elements)
			{
				element.Scale(sx, sy);
			}
		}

		public void ScaleTo(double width, double height)
		{
			BBox2 box = GetBBox();

			if (box.IsEmpty)
			{
				return;
			}

			// The factors come from the generated bounding box. For example, a box 4 wide and 2
			// high with ScaleTo(8, 8) calls Scale(2, 4).
			Scale(width / box.Width, height / box.Height);
		}

		public bool AddRect(double width, double height)
		{
			// A closed shape must be the path's only element. Setting closed afterwards makes
			// every later Add call return false.
			if (elements.Count > 0 || closed)
			{
				return false;
			}

			// A negative index from Add means the element was not stored, so closed stays
			// unchanged.
			int index = elements.Add(new PathRect(width, height));

			if (index >= 0)
			{
				closed = true;

				return true;
			}

			return false;
		}

		public bool AddCircle(double radius)
		{
			// Uses 32 segments by default. AddEllipse and AddArc use the same count.
			return AddCircle(radius, 32);
		}
		public bool AddCircle(double radius, int numberOfSegments)
		{
			if (elements.Count > 0 || closed)
			{
				return false;
			}

			int index = elements.Add(new PathCircle(radius, numberOfSegments));

			if (index >= 0)
			{
				closed = true;

				return true;
			}

			return false;
		}

		public bool AddEllipse(double radiusX, double radiusY)
		{
			return AddEllipse(radiusX, radiusY, 32);
		}
		public bool AddEllipse(double radiusX, double radiusY, int numberOfSegments)
		{
			if (elements.Count > 0 || closed)
			{
				return false;
			}

			int index = elements.Add(new PathEllipse(radiusX, radiusY, numberOfSegments));

			if (index >= 0)
			{
				closed = true;

				return true;
			}

			return false;
		}

		public bool AddLine(double angle, double length)
		{
			// Open elements may follow existing elements, but not once the path is closed.
			if (closed)
			{
				return false;
			}

			return elements.Add(new PathLine(angle, length)) >= 0;
		}

		public bool AddArc(double radius, double startAngle, double sweepAngle)
		{
			return AddArc(radius, startAngle, sweepAngle, 32);
		}
		public bool AddArc(double radius, double startAngle, double sweepAngle, int numberOfSegments)
		{
			if (closed)
			{
				return false;
			}

			return elements.Add(new PathArc(radius, startAngle, sweepAngle, numberOfSegments)) >= 0;
		}

		public bool AddPoly(Poly2 polygon)
		{
			// A closed polygon follows the same rules as the other closed shapes. An open one only
			// needs the path to be open.
			if (polygon.Closed)
			{
				if (elements.Count > 0 || closed)
				{
					return false;
				}
			}
			else
			{
				if (closed)
				{
					return false;
				}
			}

			if (elements.Add(new PathPoly(polygon)) >= 0)
			{
				// Copying the polygon's flag leaves the path open after an open polygon is added.
				closed = polygon.Closed;

				return true;
			}

			return false;
		}

		public bool AddShape(Poly2 shape)
		{
			if (elements.Count > 0 || closed)
			{
				return false;
			}

			if (elements.Add(new PathShape(shape)) >= 0)
			{
				closed = true;

				return true;
			}

			return false;
		}

		public bool AddQuadrangle(Quadrangle2 quadrangle)
		{
			if (elements.Count > 0 || closed)
			{
				return false;
			}

			if (elements.Add(new PathQuadrangle(quadrangle)) >= 0)
			{
				closed = true;

				return true;
			}

			return false;
		}

		/// <summary>
		/// Replays every element from the origin and returns a copy of the last generated point. It
		/// returns null if an element fails to add points, or if elements exist but no point beyond
		/// the origin was produced. An empty path returns a copy of the origin.
		/// </summary>
		public Vector2 GetCurrentPosition()
		{
			Vector2 result = null;

			if (elements.Count > 0)
			{
				Vector2List points = new Vector2List();

				// Create path points until no success
				int index = points.Add(origin);

				foreach (PathElement element in elements)
				{
					if (!element.AddPoints(points))
					{
						return null;
					}
				}

				if (points.Count > 1)
				{
					result = new Vector2(points[points.Count - 1]);
				}
			}
			else
			{
				result = new Vector2(origin);
			}

			return result;
		}

		public Poly2 GetPolygon()
		{
			// The polygon takes its Closed flag from the path, and its first point is a copy of
			// the origin.
			Poly2 result = new Poly2();

			result.Closed = closed;

			// Create path points until no success
			int index = result.Points.Add(new Vector2(origin));

			foreach (PathElement element in elements)
			{
				if (!element.AddPoints(result.Points))
				{
					// One failing element discards the whole result, so callers must handle null.
					return null;
				}
			}

			return result;
		}

		/// <summary>
		/// The result is always marked closed and starts at the origin. Each element's AddBounds
		/// receives the polygon from GetPolygon along with the output point list.
		/// </summary>
		public Poly2 GetBoundingPolygon()
		{
			// First create a polygon path.
			Poly2 path = GetPolygon();

			Poly2 result = new Poly2();

			result.Closed = true;

			// Create path points until no success
			int index = result.Points.Add(new Vector2(origin));

			foreach (PathElement element in elements)
			{
				if (!element.AddBounds(path, result.Points))
				{
					return null;
				}
			}

			return result;
		}

		public Vector2 GetCenter()
		{
			// The center is the middle of the bounding box, so an empty path uses the values of an
			// empty box.
			BBox2 bBox = GetBBox();

			return new Vector2(0.5 * (bBox.min.x + bBox.max.x),
							   0.5 * (bBox.min.y + bBox.max.y));
		}
	}
}
