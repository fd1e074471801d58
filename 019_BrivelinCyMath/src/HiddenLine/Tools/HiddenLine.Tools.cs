using System;

namespace Brivelin.CyMath.HiddenLine.Tools
{
	/// <summary>
	/// Enclosing class for a plane equation
	/// </summary>
	public class hPlane
	{
		/// <summary>
		/// unit normal of the plane
		/// </summary>
		public Vector3 n;

		/// <summary>
		/// constant of the plane
		/// </summary>
		public double D;

		/// <summary>
		/// constructor
		/// </summary>
		/// <param name="n">unit normal</param>
		/// <param name="D">constant</param>
		public hPlane(Vector3 n, double D)
		{
			this.n = n;
			this.D = D;
		}

		/// <summary>
		/// copy constructor
		/// </summary>
		/// <param name="src"> plane to be duplicated</param>
		public hPlane(hPlane src)
		{
			n = new Vector3(src.n);
			D = src.D;
		}

		/// <summary>
		/// Calculation of the z coordinate from the x and y coordinates of the
		/// given point; the normal must have n.z != 0
		/// </summary>
		/// <param name="v">3D coordinate, of which the z is unknown
		/// </param>
		/// <returns>the z coordinate</returns>
		public double ZCoordinate(Vector3 v)
		{
			// From n·v + D = 0, solved for z. This divides by zero when the plane is vertical.
			return -(n.x * v.x + n.y * v.y + D) / n.z;
		}

		/// <summary>
		/// Intersection of a line defined by a direction and a point with the
		/// plane.
		/// Returns null for no intersection
		/// </summary>
		/// <param name="p1">point on the line</param>
		/// <param name="v">direction vector of the line</param>
		public Vector3 RayIntersection(Vector3 p1, Vector3 v, double eps)
		{
			// With points on the line written as p1 + t·v, the plane equation gives t = (n·p1 + D)
			// / -(n·v).
			double a = Vector3.DotProduct(p1, n) + D;
			double b = -Vector3.DotProduct(v, n);
			// When |n·v| ≤ eps the line is taken as parallel to the plane. The result can also lie
			// behind p1, because t is not limited to positive values.
			if (System.Math.Abs(b) > eps)
			{
				double t = a / b;
				return new Vector3(p1.x + t * v.x, p1.y + t * v.y, p1.z + t * v.z);
			}
			else
				return (Vector3)null;
		}
	}
}
