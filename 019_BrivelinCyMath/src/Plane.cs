using System;
using System.Drawing;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath
{
    /// <summary>
    /// Represents a plane in three dimensions in Hessian Form
    /// </summary>
    [Serializable]
    public class Plane : ICloneable
    {
        private Vector3 normal;
        private double constant;
        private object tag;

        /// <summary>
        /// Creates a plane
        /// </summary>
        public Plane()
        {
            // The default plane is z = 0 with unit normal +Z, the same plane as planeXY.
            normal = new Vector3(Vector3.unitZ);
            constant = 0.0;
            tag = null;
        }

        /// <summary>
        /// Creates a plane with a specified normal vector and distance.
        /// </summary>
        /// <param name="normal">Normal vector</param>
        /// <param name="distance">Distance from origin</param>
        public Plane(Vector3 normal, double distance)
        {
            // The normal is cloned so later edits to the caller's vector do not move this plane.
            // The distance is stored as given, so it is the true distance only when the normal has
            // unit length.
            this.normal = (Vector3)normal.Clone();
            constant = distance;
            tag = null;
        }

        /// <summary>
        /// Creates a plane from a normal vector and a point within the plane.
        /// </summary>
        /// <param name="normal">Normal vector.</param>
        /// <param name="point">Point within the plane.</param>
        public Plane(Vector3 normal, Vector3 point)
        {
            this.normal = (Vector3)normal.Clone();
            // The constant is normal·point, so the point satisfies GetDistance(point) == 0. It is
            // scaled by the normal's length, because this overload does not normalize.
            constant = normal.DotProduct(point);
            tag = null;
        }

        /// <summary>
        /// Creates a plane by an extruding a line.
        /// </summary>
        /// <param name="line">Line</param>
        /// <param name="height">Extrusion height</param>
        public Plane(Line3 line, double height)
        {
            // A vertical plane through the line is built by lifting p1 by height along Z. A
            // vertical line, or a height of zero, makes the three points collinear.
            Vector3 p3 = new Vector3(line.p1);
            p3.Translate(0.0, 0.0, height);
            this.Redefine(line.p1, line.p2, p3);
            tag = null;
        }

        /// <summary>
        /// Creates the plane from the supplied 3 points.
        /// </summary>
        /// <param name="point0">The first point</param>
        /// <param name="point1">The second point </param>
        /// <param name="point2">The third point</param>
        public Plane(Vector3 point0, Vector3 point1, Vector3 point2)
        {
            // The default values are set first so the fields are never unset before Redefine
            // overwrites them.
            normal = new Vector3(Vector3.unitZ);
            constant = 0.0;
            Redefine(point0, point1, point2);
            tag = null;
        }

        /// <summary>
        /// Creates the plane from a polygon.
        /// </summary>
        /// <param name="polygon">Polygon with at least 3 points</param>
        public Plane(Poly3 polygon)
        {
            normal = new Vector3(Vector3.unitZ);
            constant = 0.0;
            // With fewer than 3 points the plane keeps its default of z = 0 instead of throwing.
            if (polygon.PointCount >= 3)
            {
                this.CopyValuesFrom(polygon.GetPolygonPlane());
            }
            tag = null;
        }

        /// <summary>
        /// Creates a copy of the supplied plane.
        /// </summary>
        public Plane(Plane plane)
        {
            if (plane == null)
            {
                throw new BaseArgumentNullException("plane");
            }
            this.normal = (Vector3)plane.normal.Clone();
            this.constant = plane.constant;
            // The tag is not copied, so the new plane starts with no user data.
            this.tag = null;
        }

        /// <summary>
        /// XY plane
        /// </summary>
        public static readonly Plane planeXY = new Plane(Vector3.unitZ, 0.0);

        /// <summary>
        /// XZ Plane
        /// </summary>
        public static readonly Plane planeXZ = new Plane(Vector3.unitY, 0.0);

        /// <summary>
        /// YZ Plane
        /// </summary>
        public static readonly Plane planeYZ = new Plane(Vector3.unitX, 0.0);

			/// <summary>
			/// Creates a copy of the plane.
			/// </summary>
        public virtual object Clone()
        {
            return new Plane(this);
        }

        /// <summary>
        /// Normal vector
        /// </summary>
        public Vector3 Normal
        {
            get { return normal; }
            // The stored vector is overwritten in place, so existing references to Normal keep
            // seeing the current value.
            set { normal.CopyValuesFrom(value); }
        }

        /// <summary>
        /// A
        /// </summary>
        public double A
        {
            get { return normal.x; }
            set { normal.x = value; }
        }

        /// <summary>
        /// B
        /// </summary>
        public double B
        {
            get { return normal.y; }
            set { normal.y = value; }
        }

        /// <summary>
        /// C component.
        /// </summary>
        public double C
        {
            get { return normal.z; }
            set { normal.z = value; }
        }

        /// <summary>
        /// D
        /// </summary>
        public double D
        {
            get { return constant; }
            set { constant = value; }
        }

        /// <summary>
        /// User-definable data.
        /// </summary>
        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        /// <summary>
        /// This plane is copied to the destination.
        /// </summary>
        public void CopyValuesTo(Plane destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            if (destination == this)
            {
                return;
            }
            // The destination's normal object is written into rather than replaced, so references
            // held to it stay valid. The tag is not copied.
            normal.CopyValuesTo(destination.normal);
            destination.constant = constant;
        }

        /// <summary>
        /// The specified plane is copied to this plane.
        /// </summary>
        public void CopyValuesFrom(Plane source)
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

        /// <summary>
        /// Testing which side of plane a point lies on.
        /// </summary>
        public Util.PlaneSide GetPlaneSide(Vector3 point)
        {
            double dist = GetDistance(point);
            // A point within the Util.NearZero tolerance counts as coplanar, so points very close
            // to the plane are not split into positive and negative.
            if (Util.NearZero(dist)) return Util.PlaneSide.Coplanar;
            else if (dist > 0.0) return Util.PlaneSide.Positive;
            return Util.PlaneSide.Negative;
        }

        /// <summary>
        /// Returns the signed height component of a point relative to the plane.
        /// </summary>
        public double GetDistanceToPoint(Vector3 point)
        {
            // This uses the point normal*constant as the base point, which lies on the plane only
            // when |normal| == 1. Dividing by |normal|² returns the signed distance measured in
            // multiples of the normal's length.
            double num = Vector3.DotProduct(point - normal * constant, normal);
            double den = Vector3.DotProduct(normal, normal);
            // A zero normal has no direction, so the result is 0 instead of a division by zero.
            if (System.Math.Abs(den) < 1e-10)
            {
                return 0.0;
            }
            return num / den;
        }

        /// <summary>
        /// Returns the signed distance of the supplied point, positive above and negative below the plane.
        /// </summary>
        public double GetDistance(Vector3 point)
        {
            // The result equals the Euclidean distance only for a unit normal. With normal (0,0,2)
            // and constant 2, the point (0,0,3) gives 4.
            return normal.DotProduct(point) - constant;
        }

        /// <summary>
        /// Redefines the plane from the supplied 3 points.
        /// </summary>
        /// <param name="point0">The first point</param>
        /// <param name="point1">The second point</param>
        /// <param name="point2">The third point</param>
        public void Redefine(Vector3 point0, Vector3 point1, Vector3 point2)
        {
            Vector3 edge1 = point1 - point0;
            Vector3 edge2 = point2 - point0;
            // The winding order of the points decides the normal direction. Swapping point1 and
            // point2 flips the normal and negates the constant.
            normal = edge1.CrossProduct(edge2);
            double mag;
            // The magnitude is not checked, so collinear or coincident points give a zero cross
            // product and leave the normal un-normalized.
            mag = normal.Normalize();
            constant = normal.DotProduct(point0);
        }

        /// <summary>
        /// Redefines a plane from the supplied 3 points. The simple definition may be insufficient for some triangles. Defining plane with a point set, which uses brute-force point set fit computation, is more resolution independent.
        /// </summary>
        /// <param name="simple">Use simple plane definition, points are always coplanar</param>
        /// <param name="point0">The first point</param>
        /// <param name="point1">The second point</param>
        /// <param name="point2">The third point</param>
        public void RedefineEx(bool simple, Vector3 point0, Vector3 point1, Vector3 point2)
        {
            if (simple)
            {
                // These are the cofactor expansions of the cross product (p1-p0)×(p2-p0), written
                // out so no temporary vectors are allocated.
                normal.x = point0.y * (point1.z - point2.z) + point1.y * (point2.z - point0.z) + point2.y * (point0.z - point1.z);
                normal.y = point0.z * (point1.x - point2.x) + point1.z * (point2.x - point0.x) + point2.z * (point0.x - point1.x);
                normal.z = point0.x * (point1.y - point2.y) + point1.x * (point2.y - point0.y) + point2.x * (point0.y - point1.y);
                // The constant is the triple product p0·(p1×p2). It equals normal·p0
                // before scaling, which keeps it consistent with GetDistance.
                constant = (point0.x * (point1.y * point2.z - point2.y * point1.z) + point1.x * (point2.y * point0.z - point0.y * point2.z) + point2.x * (point0.y * point1.z - point1.y * point0.z));
                double norm = normal.Length;
                // Below this length the points are treated as degenerate.
                if (norm > 1e-8)
                {
                    double norminv = 1.0 / norm;
                    normal.x *= norminv;
                    normal.y *= norminv;
                    normal.z *= norminv;
                    constant *= norminv;
                }
                else
                {
                    // For degenerate points, a horizontal plane through point0 is used instead of
                    // a zero normal.
                    normal.CopyValuesFrom(Vector3.unitZ);
                    constant = point0.z;
                }
            }
            else
            {
                // The three points go through the polygon-plane fit, so both RedefineEx branches
                // use the same ordering convention through Poly3. The returned indices are not
                // needed.
                Poly3 polygon = new Poly3();
                int point0index = polygon.Points.Add(point0);
                int point1index = polygon.Points.Add(point1);
                int point2index = polygon.Points.Add(point2);

                Plane plane = polygon.GetPolygonPlane();
                this.CopyValuesFrom(plane);
            }
        }

        /// <summary>
        /// Returns the angle between this and the supplied plane.
        /// </summary>
        public double GetAngleTo(Plane plane)
        {
            if (plane == null)
            {
                throw new BaseArgumentNullException("plane");
            }
            // This gives the true angle only for unit normals. Opposite normals give pi, not 0.
            return Util.ACos(Vector3.DotProduct(normal, plane.normal));
        }
		/// <summary>
		/// Returns the angle of this plane relative to the supplied one.
		/// </summary>
		public double GetAngleTo(Util.PlaneType refPlane)
		{
			double angle = 0;
			switch (refPlane)
			{
				case Util.PlaneType.PlaneXY:
					angle = this.GetAngleTo(Plane.planeXY);
					break;
				case Util.PlaneType.PlaneXZ:
					angle = this.GetAngleTo(Plane.planeXZ);
					break;
				case Util.PlaneType.PlaneYZ:
					angle = this.GetAngleTo(Plane.planeYZ);
					break;
				default:
					break;
			}
			return angle;
		}

		public bool IsPerpendicularTo(Util.PlaneType refPlane)
		{
			double angle = this.GetAngleTo(refPlane);
			// The ±3π/2 cases can never be hit while GetAngleTo returns an ACos value in [0, pi].
			// They are harmless, and only π/2 is effective.
			if ((Util.Abs(angle - MathUtil.HALFPI) < 0.00001) || (Util.Abs(angle - 3 * MathUtil.HALFPI) < 0.00001) ||
					(Util.Abs(angle - (-MathUtil.HALFPI)) < 0.00001) || (Util.Abs(angle - (-3 * MathUtil.HALFPI)) < 0.00001) )
				return true;
			else
				return false;
		}

        /// <summary>
        /// Height of plane at specified 2 dimensional coordinate.
        /// </summary>
        public double GetZHeightAt(Vector2 pos)
        {
            return GetZHeightAt(pos.x, pos.y);
        }

        /// <summary>
        /// Height of plane at specified 2 dimensional coordinate.
        /// </summary>
        public double GetZHeightAt(double x, double y)
        {
            // For a vertical plane, Z is not a function of x and y, so 0 is returned as a sentinel
            // rather than infinity.
            if (C == 0.0)
            {
                return 0.0;
            }
            // This solves Ax + By + Cz = D for z. For the plane z = 5 with normal (0,0,1), the
            // result is 5 everywhere.
            return (D - A * x - B * y) / C;
        }

        /// <summary>
        /// Returns the Plane rotation around the specified axis.
        /// </summary>
        public double GetRotation(Util.AxisType axis)
        {
            // The slopes are sampled one unit along each axis from the height at the origin.
            // Vertical planes give 0 for every sample, because GetZHeightAt returns 0 when C is 0.
            double h = this.GetZHeightAt(0, 0);
            double y_h = this.GetZHeightAt(0, 1);
            double y_l = this.GetZHeightAt(0, -1);
            double x_h = this.GetZHeightAt(1, 0);
            double angle = 0.0;
            switch (axis)
            {
                case Util.AxisType.XAxis:
                    angle = Util.Atan(y_h - h);
                    break;
                case Util.AxisType.YAxis:
                    angle = Util.Atan(x_h - h);
                    break;
                case Util.AxisType.ZAxis:
                    // When B is 0, a tiny divisor is used so the slope stays finite with the sign
                    // of -A. This keeps atan near ±π/2 instead of dividing by zero.
                    double _ang = (B == 0.0) ? (-A / 1e-11) : (-A / B);
                    if (_ang >= 0.0) //2Q, 4Q
                    {
                        // A flat Y direction means the trace runs along the Y axis, so the angle
                        // is fixed at -π/2 instead of the atan value.
                        if (Util.Abs(y_h - h) < 0.001)
                            angle = -MathUtil.HALFPI;
                        else if (Util.Abs(x_h - h) < 0.001)
                            angle = (y_h > h) ? 0.0 : MathUtil.PI;
                        else
                            angle = (y_h >= h) ? Util.Atan(_ang) : (MathUtil.PI + Util.Atan(_ang));
                    }
                    else // 1Q, 3Q
                    {
                        if (Util.Abs(y_l - h) < 0.001)
                            angle = MathUtil.HALFPI;
                        else if (Util.Abs(x_h - h) < 0.001)
                            angle = (y_h > h) ? 0.0 : MathUtil.PI;
                        else
                            angle = (y_l >= h) ? (MathUtil.PI + Util.Atan(_ang)) : (2.0 * MathUtil.PI + Util.Atan(_ang));
                    }
                    break;
            }
            return angle;
        }

        /// <summary>
        /// Gets a point that lies on the plane.
        /// </summary>
        public Vector3 GetPointInPlane()
        {
            // This lies on the plane only for a unit normal, because normal·(normal*D) = |n|²·D.
            return normal * constant;
        }

        /// <summary>
        /// Returns a point in the plane at the specified x, y coordinates.
        /// </summary>
        public Vector3 GetPointInPlane(double x, double y)
        {
            return new Vector3(x, y, GetZHeightAt(x, y));
        }

        /// <summary>
        /// Returns the transformation matrix of this plane's reflection effect.
        /// </summary>
        public Matrix4 CreateReflectionMatrix()
        {
            // This is the Householder reflection I - 2nnᵀ plus the translation -2nD. It is a true
            // reflection only for a unit normal.
            return new Matrix4(-2.0 * normal.x * normal.x + 1, -2.0 * normal.x * normal.y, -2.0 * normal.x * normal.z, -2.0 * normal.x * constant,
               -2.0 * normal.y * normal.x, -2.0 * normal.y * normal.y + 1, -2.0 * normal.y * normal.z, -2.0 * normal.y * constant,
               -2.0 * normal.z * normal.x, -2.0 * normal.z * normal.y, -2.0 * normal.z * normal.z + 1, -2.0 * normal.z * constant,
               0.0, 0.0, 0.0, 1);
        }

        /// <summary>
        /// Calculates the inverse transformation matrix of this plane, rotating and translating the plane to set matches the X-Y plane.
        /// </summary>
        public Matrix4 CreateInverseMatrix()
        {
            // The foot point normal*D is moved to the origin first, so the rotations below pivot
            // about a point that lies in the plane.
            Matrix4 m = Matrix4.Translation(-normal.x * constant, -normal.y * constant, -normal.z * constant);
            double norm = Util.Sqrt(normal.x * normal.x + normal.y * normal.y);
            if (norm > 1e-8)
            {
                // The tilt from vertical, atan2(z, horizontal) - π/2, is the X rotation that lays
                // the normal onto Z after the Z rotation aligns its horizontal part.
                double angle = Util.Atan2(normal.z, norm) - MathUtil.HALFPI;
                double angle2 = Util.Atan2(normal.y, normal.x) - MathUtil.HALFPI;
                m *= Matrix4.RotationZ(angle2);
                m *= Matrix4.RotationX(angle);
            }
            else if (normal.z < -1e-8)
            {
                // A normal pointing straight down needs a half turn about X. RotationX(-1, 0) takes
                // cos and sin arguments here, by the same pattern as PlanePN.
                m *= Matrix4.RotationX(-1, 0);
            }

            if (normal.y < -1e-8)
            {
                m *= Matrix4.RotationZ(-1, 0);
            }

            return m;
        }

        /// <summary>
        /// Normalizes the normal vector of this plane and scales the constant accordingly.
        /// </summary>
        public void Normalize()
        {
            double magnitude = normal.Normalize();
            // The constant is divided by the old length so the plane keeps the same points. A zero
            // normal divides by zero.
            constant /= magnitude;
        }

        /// <summary>
        /// Returns true if this and the supplied plane are essentially equal.
        /// </summary>
        public bool EqualsEx(Plane plane, double tolerance)
        {
            if (plane == null)
            {
                return false;
            }
            // One tolerance is used for both the normal components and the constant. Planes with
            // opposite normals but the same surface compare unequal.
            return normal.NearEqual(plane.normal, tolerance) && Util.NearEqual(constant, plane.constant, tolerance);
        }

        /// <summary>
        /// Returns the intersection between a line and this plane. If there is an intersection, the intersection point and proportion along the line is returned.
        /// </summary>
        public IntersectionResult Intersection(Line3 line)
        {
            Vector3 lineDir = line.p2 - line.p1;
            double den = normal.DotProduct(lineDir);
            if (Util.Abs(den) < 1e-8)
            {
                return new IntersectionResult(false, 0.0, null);
            }
            else
            {
                // k is the parameter along p1→p2, so 0 means p1 and 1 means p2. The line is
                // unbounded, so k can fall outside [0, 1].
                double k = (constant - normal.DotProduct(line.p1)) / den;
                return new IntersectionResult(true, k, new Vector3(line.p1.x + k * lineDir.x, line.p1.y + k * lineDir.y, line.p1.z + k * lineDir.z));
            }
        }

        /// <summary>
        /// Returns the intersection between a ray and this plane. If there is an intersection, the intersection point and proportion along the ray is returned.
        /// </summary>
        public IntersectionResult Intersection(Ray ray)
        {
            double den = normal.DotProduct(ray.direction);
            if (Util.Abs(den) < 1e-8)
            {
                return new IntersectionResult(false, 0.0, null);
            }
            double k = (constant - normal.DotProduct(ray.origin)) / den;
            // Hits behind the origin, or beyond ray.length in units of the direction vector, are
            // rejected.
            if (k < 0.0f || k > ray.length)
            {
                return new IntersectionResult(false, 0.0, null);
            }
            else
            {
                return new IntersectionResult(true, k, new Vector3(ray.origin.x + k * ray.direction.x, ray.origin.y + k * ray.direction.y, ray.origin.z + k * ray.direction.z));
            }
        }

        /// <summary>
        /// Returns whether or not the supplied plane intersects this one. If there is an intersection, the intersection is calculated.
        /// </summary>
        public IntersectionResult Intersection(Plane plane)
        {
            // Parallel or coincident planes have no single intersection line.
            if (normal.CrossProduct(plane.normal).NearEqual(Vector3.zeroVector))
            {
                return new IntersectionResult(false, null);
            }
            else
            {
                double n00 = normal.DotProduct(normal);
                double n01 = normal.DotProduct(plane.normal);
                double n11 = plane.normal.DotProduct(plane.normal);
                double det = n00 * n11 - n01 * n01;
                // This solves for the point c0·n0 + c1·n1 that satisfies both plane equations,
                // with the 2×2 Gram determinant. det is nonzero because the normals are not
                // parallel.
                double c0 = (constant * n11 - plane.constant * n01) / det;
                double c1 = (plane.constant * n00 - constant * n01) / det;
                Vector3 pointOnLine = normal * c0 + plane.normal * c1;
                Vector3 lineDir = normal.CrossProduct(plane.normal);
                // The direction is the unnormalized cross product, so the second point is not at
                // unit distance.
                return new IntersectionResult(true, new Line3(pointOnLine, pointOnLine + lineDir));
            }
        }

        /// <summary>
        /// Returns true if this and the supplied object (if it is a Plane) are nearly equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }
            Plane plane = obj as Plane;
            if (plane != null)
            {
                // Near-equality makes the == operator tolerant, but GetHashCode is exact, so
                // nearly equal planes can hash differently.
                return normal.NearEqual(plane.normal) && Util.NearEqual(constant, plane.constant);
            }
            return false;
        }

        /// <summary>
        /// Returns hash code.
        /// </summary>
        public override int GetHashCode()
        {
            return constant.GetHashCode() ^ normal.GetHashCode();
        }

        /// <summary>
        /// Returns the equation of the plane.
        /// </summary>
        public override string ToString()
        {
            return String.Format("{0} = Normal dot v, Normal = {1}", constant, normal.ToString());
        }

        /// <summary>
        /// Tests whether two planes are equal.
        /// </summary>
        public static bool operator ==(Plane left, Plane right)
        {
            if (object.ReferenceEquals(left, right))
            {
                return true;
            }
            // The casts to object stop a recursive call into this operator.
            if ((object)left == null || (object)right == null)
            {
                return false;
            }
            else
            {
                return left.Equals(right);
            }
        }

        /// <summary>
        /// Tests whether two planes are not equal.
        /// </summary>
        public static bool operator !=(Plane left, Plane right)
        {
            return !(left == right);
        }


    }
}
