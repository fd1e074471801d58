using System;

using Brivelin.PrilaZo;

using Brivelin.CyMath.Geo3D;



namespace Brivelin.CyMath

{

    /// <summary>

    /// Plane defined by point and normal

    /// </summary>

    [Serializable]

    public class PlanePN : ICloneable

    {

        private Vector3 point;

        private Vector3 normal;

        private object tag;



        /// <summary>

        /// Creates a plane

        /// </summary>

        public PlanePN()

        {

            point = new Vector3(0, 0, 0);

            normal = new Vector3(Vector3.unitZ);

            tag = null;

        }

        /// <summary>

        /// Clone another plane as copy

        /// </summary>

        /// <param name="plane">Another Plane</param>

        public PlanePN(PlanePN plane)

        {

            if (plane == null)

            {

                throw new BaseArgumentNullException("plane");

            }

            // Unlike Plane's copy constructor, this one keeps the tag.
            this.point = new Vector3(plane.point);

            this.normal = new Vector3(plane.normal);

            this.tag = plane.tag;

        }



        /// <summary>

        /// Clone myself as copy

        /// </summary>

        /// <returns>a Plane</returns>

        public virtual object Clone()

        {

            return new PlanePN(this);

        }



        /// <summary>

        /// creates a plane from point and normal

        /// </summary>

        /// <param name="point">normal's base Vector3</param>

        /// <param name="normal">normal Vector3</param>

        public PlanePN(Vector3 point, Vector3 normal)

        {

            this.point = new Vector3(point);

            this.normal = new Vector3(normal);

            tag = null;

        }



        /// <summary>

        /// creates a plane from point plus tag and normal

        /// </summary>

        /// <param name="point">normal's base Vector3</param>

        /// <param name="normal">normal Vector3</param>

        /// <param name="tag">tag of this plane</param>

        public PlanePN(Vector3 point, Vector3 normal, object tag)

        {

            this.point = new Vector3(point);

            this.normal = new Vector3(normal);

            this.tag = tag;

        }



        /// <summary>

        /// Creates a plane from the point and normal values.

        /// </summary>

        /// <param name="pointX">point x coordinate</param>

        /// <param name="pointY">point y coordinate</param>

        /// <param name="pointZ">point z coordinate</param>

        /// <param name="normalX">normal x coordinate</param>

        /// <param name="normalY">normal y coordinate</param>

        /// <param name="normalZ">normal z coordinate</param>

        public PlanePN(double pointX, double pointY, double pointZ,

            double normalX, double normalY, double normalZ)

        {

            this.point = new Vector3(pointX, pointY, pointZ);

            this.normal = new Vector3(normalX, normalY, normalZ);

            tag = null;

        }



        /// <summary>

        /// Base vector Point

        /// </summary>

        public Vector3 Point

        {

            get { return point; }

            set { point.CopyValuesFrom(value); }

        }



        /// <summary>

        /// normal Vector3

        /// </summary>

        public Vector3 Normal

        {

            get { return normal; }

            set { normal.CopyValuesFrom(value); }

        }



        /// <summary>

        /// anything can be stored and retrieved here

        /// </summary>

        public object Tag

        {

            get { return tag; }

            set { tag = value; }

        }



        /// <summary>

        /// Transform a plane with a given matrix

        /// </summary>

        /// <param name="Mat">a Matrix34</param>

        public void Trans(Matrix34 Mat)

        {

            Vector3 V1 = Mat.MultPoint(point);

            // The normal is sent through MultPoint as the offset point+normal and then subtracted,
            // so the matrix's translation cancels out. Under a non-uniform scale this differs from
            // MultNormal.
            Vector3 V2 = Mat.MultPoint(point + normal);

            normal = V2 - V1;

            point = V1;

        }



        /// <summary>

        /// Calculate parallel plane and override for this PlanePN

        /// </summary>

        /// <param name="dDistance">distance of parallel movement</param>

        public void InParallelDisplace(double dDistance)

        {

            // With a non-unit normal, the point moves dDistance times the normal's length.
            Vector3 V = normal * dDistance;

            point = Vector3.Add(point, V);

        }



        /// <summary>

        /// Calculate the intersection of a plane with a line

        /// </summary>

        /// <param name="LineP1">line start Vector3</param>

        /// <param name="LineP2">line end Vector3</param>

        /// <returns>line intersection Vector3</returns>

        public Vector3 Intersection(Vector3 LineP1, Vector3 LineP2)

        {

            return Vector3.IntersectionLinePlane(LineP1, LineP2, point, normal);

        }



        /// <summary>

        /// Returns the effective distance from this plane to specified point. Note that it can return negative values as well.

        /// </summary>

        public double DistanceToPoint(Vector3 Point)

        {

            // This returns the distance in units of |normal|. It is the true distance only when
            // the normal has unit length.
            double num = Vector3.DotProduct(Point - point, normal);

            double den = Vector3.DotProduct(normal, normal);

            // A zero normal returns 0 instead of dividing by zero.
            if (System.Math.Abs(den) < 1e-10)

            {

                return 0.0;

            }

            return num / den;

        }



        /// <summary>

        /// Returns the absolute distance from this plane to specified point. Above plane and below plane will result in the same absolute distance.

        /// </summary>

        /// <param name="Point">point relative to a plane</param>

        /// <returns>the absolute distance from the plane to point</returns>

        public double DistanceToPointAbs(Vector3 Point)

        {

            double num = Vector3.DotProduct(Point - point, normal);

            double den = Vector3.DotProduct(normal, normal);

            if (System.Math.Abs(den) < 1e-10)

            {

                return 0.0;

            }

            return System.Math.Abs(num / den);

        }



        /// <summary>

        /// Create inverse Matrix for this Plane, which render Plane to X-Y coplane

        /// </summary>

        public Matrix34 CreateInverseMatrix()

        {

            return CreateInverseMatrix(this.point, this.normal);

        }



        /// <summary>

        /// Trans a plane with a given matrix

        /// </summary>

        /// <param name="PL1">a PlanePN</param>

        /// <param name="mat">a Matrix34</param>

        public static PlanePN Trans(PlanePN PL1, Matrix34 mat)

        {

            // Unlike the instance Trans, the normal here goes through MultNormal.
            PlanePN pNew = new PlanePN(mat.MultPoint(PL1.point), mat.MultNormal(PL1.normal), PL1.Tag);

            return pNew;

        }



        /// <summary>

        /// Multiply a plane with a matrix, return a new plane

        /// </summary>

        /// <param name="PL">a PlanePN</param>

        /// <param name="mat">a Matrix34</param>

        public static PlanePN operator *(PlanePN PL, Matrix34 mat)

        {

            PlanePN pNew = new PlanePN(mat.MultPoint(PL.point), mat.MultNormal(PL.normal), PL.Tag);

            return pNew;

        }



        /// <summary>

        /// Calculate nutational angle for planes

        /// </summary>

        public static double Pitch(Vector3 N)

        {

            Vector3 Nnorm = Vector3.Normalize(N);

            // This is the angle from +Z, in [0, pi]. A horizontal normal gives π/2.
            return System.Math.Atan2(System.Math.Sqrt(Nnorm.x * Nnorm.x + Nnorm.y * Nnorm.y), Nnorm.z);

        }



        /// <summary>

        /// Create parallel plane

        /// </summary>

        public static PlanePN CloneParallel(PlanePN source, double distance)

        {

            PlanePN pl = (PlanePN)source.Clone();

            pl.InParallelDisplace(distance);

            return pl;

        }



        /// <summary>

        /// Multiply a plane with a scalar d-fold -- only affects point, the normal will remain the same

        /// </summary>

        public static PlanePN operator *(PlanePN p, double d)

        {

            if (p == null) return null;

            // Only the base point is scaled, so the result is the plane with the same normal
            // through point*d.
            return new PlanePN(p.point * d, p.normal);

        }



        /// <summary>

        /// Create inverse Matrix for this Plane, which render Plane to X-Y coplane

        /// </summary>

        public static Matrix34 CreateInverseMatrix(Vector3 point, Vector3 normal)

        {

            // first move the point to the origin, then rotate the normal onto the Z axis

            Matrix34 m = Matrix34.Translation(-point.x, -point.y, -point.z);
            // A normal with almost no horizontal part is already along Z, so only the flip case
            // needs handling.
            double norm = Util.Sqrt(normal.x * normal.x + normal.y * normal.y);
            if (norm > 1e-8)
            {
                double angle = Util.Atan2(normal.z, norm) - MathUtil.HALFPI;
                double ax, ay;
                ax = Util.Sin(angle);
                ay = Util.Cos(angle);
                double angle2 = Util.Atan2(normal.y, normal.x) - MathUtil.HALFPI;
                double bx, by;
                bx = Util.Sin(angle2);
                by = Util.Cos(angle2);
                // The rotations take cos and sin arguments, in the order RotationZ(cos, sin).
                m *= Matrix34.RotationZ(by, bx);
                m *= Matrix34.RotationX(ay, ax);
            }
            else
            {
                if (normal.z < -1e-8)
                {
                    m *= Matrix34.RotationX(-1, 0);
                }
                // There is an early return, so the final Z half-turn check is skipped for vertical
                // normals.
                return m;
            }
            Vector3 n = m.MultNormalNotNormalize(normal);
            // If the rotated normal still has positive z, another half turn about Z is appended.
            // Only the rotation part acts here, through MultNormalNotNormalize.
            if (n.z > 1e-8)
            {
                m *= Matrix34.RotationZ(-1, 0);
            }
            return m;
        }

        /// <summary>
        /// Create Plane by the parameters
        /// </summary>
        /// <param name="dAlpha">tilt angle in degrees</param>
        /// <param name="EP1">first end point</param>
        /// <param name="EP2">second end point</param>
        /// <example><code lang="c#">
        ///PlanePN periPl = PlanePN.CreatePlane(-pDegree, peripEndpoint1, peripEndpoint2);
        /// </code></example>
        public static PlanePN CreatePlane(double dAlpha, Vector3 EP1, Vector3 EP2)
        {
            PlanePN pl = new PlanePN();
            // Nearly coincident end points give no direction, so the default plane z = 0 is
            // returned.
            if (EP1.GetDistanceTo(EP2) < 0.0001) return pl;

            // dAlpha is in degrees. 0 gives normal (0,1,0), a vertical plane along X, and 90 gives
            // (0,0,1).
            Vector3 NV = new Vector3(0, Util.Cos(dAlpha / 180 * MathUtil.PI), Util.Sin(dAlpha / 180 * MathUtil.PI));

            // step 1: create vector -- |P0P3|
            Vector3 v10 = new Vector3(EP2 - EP1);

            // Step 2: find angle -- use atan2
            double dInnerAngle = System.Math.Atan2(v10.y, v10.x);

            // Step 3: create a matrix rotating by the inner angle and moving to the first end point
            Matrix34 matrix = Matrix34.RotationZ(Util.Cos(-dInnerAngle), Util.Sin(-dInnerAngle)) * Matrix34.Translation(EP1.x, EP1.y, EP1.z);

            // The plane is built at the origin in local axes, then moved by the matrix. Trans
            // rotates the normal by the edge's angle in XY and places the point at EP1.
            pl.point = new Vector3();
            pl.normal = NV;
            pl.Trans(matrix);

            return pl;
        }
    }

}
