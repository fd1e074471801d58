using System;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyMath
{
	/// <summary>
	/// Summary description for Ray.
	/// </summary>
	public class Ray
	{
		/// <summary>
		/// The beginning of the ray
		/// </summary>
		public Vector3 origin = new Vector3(0, 0, 0);

		/// <summary>
		/// the direction of the ray
		/// </summary>
		public Vector3 direction = new Vector3(0, 0, 1);

		/// <summary>
		/// Largest distance along the direction at which a hit still counts; every test that
		/// reports a distance rejects hits beyond it. The default is effectively unbounded.
		/// </summary>
		public double length = 1e10;

		public Ray() {}

		public Ray(Ray ray)
		{
			// Values are copied, so the new ray never shares vector instances with the source ray.
			origin.CopyValuesFrom(ray.origin);
			direction.CopyValuesFrom(ray.direction);
			length = ray.length;
		}
		
		/// <summary>
		/// Construct a ray with origin and direction vectors
		/// </summary>
		public Ray(Vector3 origin, Vector3 direction)
		{
			// Components are copied into this ray's own vectors, so later changes to the arguments
			// do not move the ray.
			this.origin.CopyValuesFrom(origin);
			this.direction.CopyValuesFrom(direction);
		}

		/// <summary>
		/// Construct a ray with origin and direction components
		/// </summary>
		public Ray(double originX, double originY, double originZ, double directionX, double directionY, double directionZ)
		{
			origin.x = originX;
			origin.y = originY;
			origin.z = originZ;
			direction.x = directionX;
			direction.y = directionY;
			direction.z = directionZ;
		}
		
		/// <summary>
		/// Construct a ray with a line
		/// </summary>
		public Ray(Line3 sourceLine)
		{
			// The direction is p2 minus p1, normalized, so hit distances from this ray are in
			// world units starting at p1.
			origin.CopyValuesFrom(sourceLine.p1);
			direction.CopyValuesFrom(sourceLine.p2);
			direction.Translate(-sourceLine.p1.x, -sourceLine.p1.y, -sourceLine.p1.z);
            double dummy = direction.Normalize();
		}

		/// <summary>
		/// Check if the given ray intersects the given bounding box.
		/// </summary>
		/// <param name="BoxMin">The minimum in dimension of the bounding box.</param>
		/// <param name="BoxMax">The maximum in dimension of the bounding box.</param>
		/// <returns>An IntersectResult instance.</returns>
		public IntersectResult IntersectsBoundingBox(Vector3 BoxMin, Vector3 BoxMax)
		{
			// A box with any inverted axis cannot be hit, so the method reports a miss before any
			// division.
			if (BoxMin.x > BoxMax.x || BoxMin.y > BoxMax.y || BoxMin.z > BoxMax.z)
			{
				return new IntersectResult(false, -1);
			}

			double t1, t2;
			double tMin = double.MinValue, tMax = double.MaxValue;

			// Slab test. A ray nearly parallel to an axis misses unless its origin already lies
			// between that axis's slab planes.
			if (Math.Abs(direction.x) < 1e-5)
			{
				if (origin.x < BoxMin.x || origin.x > BoxMax.x)
				{
					return new IntersectResult(false, -1);
				}
			}

			// With a zero direction component these divisions give infinities, which the min/max
			// merge below still handles.
			t1 = (BoxMin.x - origin.x) / direction.x;
			t2 = (BoxMax.x - origin.x) / direction.x;

			// The entry distance must be the smaller one, because a negative direction component
			// reverses which plane is met first.
			if(t1 > t2)
			{
				double dummy = t1;
				t1 = t2;
				t2 = dummy;
			}

			tMin = t1;
			tMax = t2;

			// A box that lies wholly behind the origin is not a hit.
			if (tMax < 0.0)
			{
				return new IntersectResult(false, -1);
			}

			if (Math.Abs(direction.y) < 1e-5)
			{
				if (origin.y < BoxMin.y || origin.y > BoxMax.y)
				{
					return new IntersectResult(false, -1);
				}
			}

			t1 = (BoxMin.y - origin.y) / direction.y;
			t2 = (BoxMax.y - origin.y) / direction.y;

			if(t1 > t2)
			{
				double dummy = t1;
				t1 = t2;
				t2 = dummy;
			}

			// The hit interval is the overlap of the slab intervals; when it becomes empty (tMin
			// greater than tMax), the ray misses.
			tMin = Math.Max(t1, tMin);
			tMax = Math.Min(t2, tMax);

			if (tMin > tMax || tMax < 0.0)
			{
				return new IntersectResult(false, -1);
			}

			if (Math.Abs(direction.z) < 1e-5)
			{
				if (origin.z < BoxMin.z || origin.z > BoxMax.z)
				{
					return new IntersectResult(false, -1);
				}
			}

			t1 = (BoxMin.z - origin.z) / direction.z;
			t2 = (BoxMax.z - origin.z) / direction.z;

			if(t1 > t2)
			{
				double dummy = t1;
				t1 = t2;
				t2 = dummy;
			}

			tMin = Math.Max(t1, tMin);
			tMax = Math.Min(t2, tMax);

			if (tMin > tMax || tMax < 0.0)
			{
				return new IntersectResult(false, -1);
			}

			// tMin can be negative when the origin is inside the box; the result then carries that
			// negative entry distance.
			if (tMin > length)
			{
				return new IntersectResult(false, -1);
			}

			return new IntersectResult(true, tMin);
		}

		/// <summary>
		/// Check if the given ray intersects the given bounding box.
		/// </summary>
		/// <param name="bbox">A BBox3 instance.</param>
		/// <returns>An IntersectResult instance.</returns>
		public IntersectResult IntersectsBoundingBox(BBox3 bbox)
		{
			return IntersectsBoundingBox(bbox.min, bbox.max);
		}

		/// <summary>
		/// Check if the ray intersects the given plane
		/// </summary>
		public IntersectResult IntersectsPlane(Plane plane)
		{
			double d1 = plane.Normal.DotProduct(direction);
			// A direction perpendicular to the normal means the ray is parallel to the plane, with
			// no single crossing point.
			if (Math.Abs(d1) < double.Epsilon)
			{
				return new IntersectResult(false, -1);
			}

			// Solves N·(o + t·d) + D = 0 for t. Example: N=(0,0,1), D=-5, o at the origin,
			// d=(0,0,1) gives t=5.
			double d2 = -((plane.Normal.DotProduct(origin) + plane.D) / d1);

			if (d2 < 0.0 || d2 > length)
			{
				return new IntersectResult(false, -1);
			}

			return new IntersectResult(true, d2);
		}
		
		/// <summary>
		/// Find the intersect vector with the given plane
		/// </summary>
		public IntersectionResult Intersection(Plane plane)
		{
			return plane.Intersection(this);
		}
		
		/// <summary>
		/// Closest approach between the line p1-p2 and this ray, taken as a second infinite line.
		/// Returns the gap between the closest points, or -1. The closest points are written into
		/// pLine and pRay, which must be non-null and are overwritten only on success.
		/// </summary>
		public double IntersectsLine(Vector3 p1, Vector3 p2, bool endless, Vector3 pLine, Vector3 pRay)
		{
			const double epsilon = 0.000002;
			Vector3 p3 = this.origin;
			Vector3 p4 = this.origin + this.direction;
			Vector3 p13 = p1 - p3;
			Vector3 p43 = p4 - p3;

			// A zero-length direction defines no line.
			if (Math.Abs(p43.x) < epsilon)
			{
				if (Math.Abs(p43.y) < epsilon)
				{
					if (Math.Abs(p43.z) < epsilon)
					{
						return -1;
					}
				}
			}
			
			Vector3 p21 = p2 - p1;
			
			if (Math.Abs(p21.x) < epsilon)
			{
				if (Math.Abs(p21.y) < epsilon)
				{
					if (Math.Abs(p21.z) < epsilon)
					{
						return -1;
					}
				}
			}
			
			double d1343 = p13.x * p43.x + p13.y * p43.y + p13.z * p43.z;
			double d4321 = p43.x * p21.x + p43.y * p21.y + p43.z * p21.z;
			double d1321 = p13.x * p21.x + p13.y * p21.y + p13.z * p21.z;
			double d4343 = p43.x * p43.x + p43.y * p43.y + p43.z * p43.z;
			double d2121 = p21.x * p21.x + p21.y * p21.y + p21.z * p21.z;
			// A denominator near zero means the two lines are parallel, so no unique closest pair
			// exists.
			double denom = d2121 * d4343 - d4321 * d4321;

			if (Math.Abs(denom) < epsilon)
			{
				return -1;
			}

			double n = (d1343 * d4321 - d1321 * d4343);

			// mua is the parameter along p1-p2 (0 at p1, 1 at p2). mub is the parameter along the
			// ray's direction.
			double mua = n / denom;
			double mub = (d1343 + d4321 * mua) / d4343;
			Vector3 pa = p1 + p21 * mua;
			Vector3 pb = p3 + p43 * mub;

			if (!endless)
			{
				// With endless false, the closest point must lie on the segment, within a
				// tolerance of 0.1. mub is never range-checked, so points behind the origin are
				// accepted.
				if (!Vector3.OnLineSegment(pa, p1, p2, 0.1))
				{
					return -1;
				}
			}
			pLine.CopyValuesFrom(pa);
			pRay.CopyValuesFrom(pb);

			return pa.GetDistanceTo(pb);
		}

		/// <summary>
		/// Point at distance t along the ray. This is a world distance only when the direction is
		/// unit length.
		/// </summary>
		public static Vector3 operator*(Ray ray, double t)
		{
			return ray.origin + (ray.direction * t);
		}

		/// <summary>
		/// Moves the ray into another space. The length is recomputed from the transformed far
		/// endpoint, so scaling in the matrix keeps the same end point.
		/// </summary>
		public static Ray operator*(Ray ray, Matrix4 mat)
		{
			Ray result = new Ray(ray);
			result.origin.Transform(mat);
			result.direction.TransformDirection(mat);
			double dummy = result.direction.Normalize();

			Vector3 v1 = ray.origin + (ray.direction * ray.length);
			v1.Transform(mat);
			// r refers to the same object as result, so setting r.length sets the returned ray's
			// length.
			Ray r = result;
			r.length = r.origin.GetDistanceTo(v1);
			return result;
		}
	}
}
