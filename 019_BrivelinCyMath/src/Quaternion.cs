using System;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A rotation as unit quaternion w + xi + yj + zk.
    /// </summary>
    [Serializable]
    public class Quaternion
    {
        /// <summary>
        /// Shared instance; must not be changed in place.
        /// </summary>
        public static readonly Quaternion identityQuat = new Quaternion(1.0, 0.0, 0.0, 0.0);

        public double w, x, y, z;

        public Quaternion()
            : this(1.0, 0.0, 0.0, 0.0)
        {
        }

        public Quaternion(double w, double x, double y, double z)
        {
            this.w = w;
            this.x = x;
            this.y = y;
            this.z = z;
        }

        /// <summary>
        /// Rotation by angle (radians, right hand) about axis; the axis is normalised here.
        /// </summary>
        public static Quaternion FromAngleAxis(double angle, Vector3 axis)
        {
            Vector3 a = axis.Normalized();
            double half = angle * 0.5;
            double s = Math.Sin(half);
            return new Quaternion(Math.Cos(half), a.x * s, a.y * s, a.z * s);
        }

        /// <summary>
        /// Rotates the vector: q v q*.
        /// </summary>
        public static Vector3 operator *(Quaternion q, Vector3 v)
        {
            Vector3 u = new Vector3(q.x, q.y, q.z);
            Vector3 uv = u.CrossProduct(v);
            Vector3 uuv = u.CrossProduct(uv);
            return v + (uv * q.w + uuv) * 2.0;
        }
    }
}
