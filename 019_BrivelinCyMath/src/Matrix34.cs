using System;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A 3x4 affine transform written for column vectors: p' = R p + t, with R in columns 0..2
    /// and the translation t (the image of the origin) in column 3. A * B applies A first, then B,
    /// so a chain reads in the order of the steps: Translation(-p) * RotationZ(..) * ...
    /// </summary>
    [Serializable]
    public class Matrix34 : ICloneable
    {
        #region Member Variables

        /// <summary>
        /// Shared instance; must not be changed in place.
        /// </summary>
        public static readonly Matrix34 identityMatrix = new Matrix34();

        private double[,] m = new double[3, 4];

        #endregion

        #region Constructors

        /// <summary>
        /// Creates an identity transform.
        /// </summary>
        public Matrix34()
        {
            m[0, 0] = m[1, 1] = m[2, 2] = 1.0;
        }

        public Matrix34(Matrix34 source)
        {
            Array.Copy(source.m, m, 12);
        }

        /// <summary>
        /// The frame of the direction p1→p2: local to world, or with inverted world to local
        /// (FromTwoPoints / FromTwoPointsInvers).
        /// </summary>
        public Matrix34(Vector3 p1, Vector3 p2, bool inverted)
            : this(inverted ? FromTwoPointsInvers(p1, p2) : FromTwoPoints(p1, p2))
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// Component comp (0..2) of axis axis: 0..2 the x, y, z directions, 3 the origin (as the
        /// flat index axis * 3 + comp; the roof structure reads [3, 0] as the origin's x).
        /// </summary>
        public double this[int axis, int comp]
        {
            get { return m[comp, axis]; }
            set { m[comp, axis] = value; }
        }

        /// <summary>
        /// The entries column by column: 0..2 the x direction, 3..5 y, 6..8 z, 9..11 the origin.
        /// </summary>
        public double this[int index]
        {
            get { return m[index % 3, index / 3]; }
            set { m[index % 3, index / 3] = value; }
        }

        /// <summary>
        /// The image of the origin.
        /// </summary>
        public Vector3 Origin
        {
            get { return new Vector3(m[0, 3], m[1, 3], m[2, 3]); }
        }

        /// <summary>
        /// The image of the local x direction (not normalised).
        /// </summary>
        public Vector3 XAxis
        {
            get { return new Vector3(m[0, 0], m[1, 0], m[2, 0]); }
        }

        public Vector3 YAxis
        {
            get { return new Vector3(m[0, 1], m[1, 1], m[2, 1]); }
        }

        public Vector3 ZAxis
        {
            get { return new Vector3(m[0, 2], m[1, 2], m[2, 2]); }
        }

        #endregion

        #region Copy

        public virtual object Clone()
        {
            return new Matrix34(this);
        }

        /// <summary>
        /// Resets the transform to the identity.
        /// </summary>
        public void InitIdentity()
        {
            CopyValuesFrom(identityMatrix);
        }

        public void CopyValuesFrom(Matrix34 source)
        {
            Array.Copy(source.m, m, 12);
        }

        #endregion

        #region Applying

        public Vector3 MultPoint(double x, double y, double z)
        {
            return new Vector3(
                m[0, 0] * x + m[0, 1] * y + m[0, 2] * z + m[0, 3],
                m[1, 0] * x + m[1, 1] * y + m[1, 2] * z + m[1, 3],
                m[2, 0] * x + m[2, 1] * y + m[2, 2] * z + m[2, 3]);
        }

        public Vector3 MultPoint(Vector3 p)
        {
            return MultPoint(p.x, p.y, p.z);
        }

        /// <summary>
        /// The image of the point (length, 0, 0) on the local x axis.
        /// </summary>
        public Vector3 MultPointX(double length)
        {
            return MultPoint(length, 0.0, 0.0);
        }

        /// <summary>
        /// x and y of the transformed point, as used for texture and plane coordinates.
        /// </summary>
        public Vector2 MultPointUV(double x, double y, double z)
        {
            Vector3 p = MultPoint(x, y, z);
            return new Vector2(p.x, p.y);
        }

        public Vector2 MultPointUV(Vector3 p)
        {
            return MultPointUV(p.x, p.y, p.z);
        }

        /// <summary>
        /// A direction through the linear part only (no translation), not normalised.
        /// </summary>
        public Vector3 MultNormalNotNormalize(Vector3 n)
        {
            return new Vector3(
                m[0, 0] * n.x + m[0, 1] * n.y + m[0, 2] * n.z,
                m[1, 0] * n.x + m[1, 1] * n.y + m[1, 2] * n.z,
                m[2, 0] * n.x + m[2, 1] * n.y + m[2, 2] * n.z);
        }

        /// <summary>
        /// A direction through the linear part, normalised.
        /// </summary>
        public Vector3 MultNormal(Vector3 n)
        {
            Vector3 r = MultNormalNotNormalize(n);
            r.Normalize();
            return r;
        }

        #endregion

        #region Combining and inverting

        /// <summary>
        /// a first, then b.
        /// </summary>
        public static Matrix34 operator *(Matrix34 a, Matrix34 b)
        {
            Matrix34 r = new Matrix34();
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 4; j++)
                {
                    double sum = (j == 3) ? b.m[i, 3] : 0.0;
                    for (int k = 0; k < 3; k++)
                        sum += b.m[i, k] * a.m[k, j];
                    r.m[i, j] = sum;
                }
            }
            return r;
        }

        public double Determinant()
        {
            return m[0, 0] * (m[1, 1] * m[2, 2] - m[1, 2] * m[2, 1])
                 - m[0, 1] * (m[1, 0] * m[2, 2] - m[1, 2] * m[2, 0])
                 + m[0, 2] * (m[1, 0] * m[2, 1] - m[1, 1] * m[2, 0]);
        }

        /// <summary>
        /// The inverse transform; a singular matrix gives null.
        /// </summary>
        public static Matrix34 Invert(Matrix34 a)
        {
            double det = a.Determinant();
            if (Math.Abs(det) < 1e-300)
                return null;
            double[,] s = a.m;
            Matrix34 r = new Matrix34();
            r.m[0, 0] = (s[1, 1] * s[2, 2] - s[1, 2] * s[2, 1]) / det;
            r.m[0, 1] = (s[0, 2] * s[2, 1] - s[0, 1] * s[2, 2]) / det;
            r.m[0, 2] = (s[0, 1] * s[1, 2] - s[0, 2] * s[1, 1]) / det;
            r.m[1, 0] = (s[1, 2] * s[2, 0] - s[1, 0] * s[2, 2]) / det;
            r.m[1, 1] = (s[0, 0] * s[2, 2] - s[0, 2] * s[2, 0]) / det;
            r.m[1, 2] = (s[0, 2] * s[1, 0] - s[0, 0] * s[1, 2]) / det;
            r.m[2, 0] = (s[1, 0] * s[2, 1] - s[1, 1] * s[2, 0]) / det;
            r.m[2, 1] = (s[0, 1] * s[2, 0] - s[0, 0] * s[2, 1]) / det;
            r.m[2, 2] = (s[0, 0] * s[1, 1] - s[0, 1] * s[1, 0]) / det;
            for (int i = 0; i < 3; i++)
                r.m[i, 3] = -(r.m[i, 0] * s[0, 3] + r.m[i, 1] * s[1, 3] + r.m[i, 2] * s[2, 3]);
            return r;
        }

        public void Invert()
        {
            Matrix34 r = Invert(this);
            if (r != null)
                CopyValuesFrom(r);
        }

        #endregion

        #region Factories

        public static Matrix34 Translation(double dx, double dy, double dz)
        {
            Matrix34 r = new Matrix34();
            r.m[0, 3] = dx;
            r.m[1, 3] = dy;
            r.m[2, 3] = dz;
            return r;
        }

        public static Matrix34 Translation(Vector3 t)
        {
            return Translation(t.x, t.y, t.z);
        }

        public static Matrix34 Scaling(double sx, double sy, double sz)
        {
            Matrix34 r = new Matrix34();
            r.m[0, 0] = sx;
            r.m[1, 1] = sy;
            r.m[2, 2] = sz;
            return r;
        }

        /// <summary>
        /// Frame rotation about x from cosine and sine: the direction (0, cos, sin) is turned onto
        /// the y axis, i.e. points turn by minus that angle.
        /// </summary>
        public static Matrix34 RotationX(double cos, double sin)
        {
            Matrix34 r = new Matrix34();
            r.m[1, 1] = cos; r.m[1, 2] = sin;
            r.m[2, 1] = -sin; r.m[2, 2] = cos;
            return r;
        }

        /// <summary>
        /// Frame rotation about y: the direction (cos, 0, -sin) is turned onto the x axis.
        /// </summary>
        public static Matrix34 RotationY(double cos, double sin)
        {
            Matrix34 r = new Matrix34();
            r.m[0, 0] = cos; r.m[0, 2] = -sin;
            r.m[2, 0] = sin; r.m[2, 2] = cos;
            return r;
        }

        /// <summary>
        /// Frame rotation about z: the direction (cos, sin, 0) is turned onto the x axis.
        /// </summary>
        public static Matrix34 RotationZ(double cos, double sin)
        {
            Matrix34 r = new Matrix34();
            r.m[0, 0] = cos; r.m[0, 1] = sin;
            r.m[1, 0] = -sin; r.m[1, 1] = cos;
            return r;
        }

        public static Matrix34 RotationX(double angle)
        {
            return RotationX(Math.Cos(angle), Math.Sin(angle));
        }

        public static Matrix34 RotationY(double angle)
        {
            return RotationY(Math.Cos(angle), Math.Sin(angle));
        }

        public static Matrix34 RotationZ(double angle)
        {
            return RotationZ(Math.Cos(angle), Math.Sin(angle));
        }

        /// <summary>
        /// World to local: p1 goes to the origin and the direction p1→p2 onto the local x axis;
        /// local y stays horizontal, local z points upwards as far as the direction allows.
        /// </summary>
        public static Matrix34 FromTwoPointsInvers(Vector3 p1, Vector3 p2)
        {
            double dx = p2.x - p1.x, dy = p2.y - p1.y, dz = p2.z - p1.z;
            double horizontal = Math.Sqrt(dx * dx + dy * dy);
            double length = Math.Sqrt(horizontal * horizontal + dz * dz);
            Matrix34 r = Translation(-p1.x, -p1.y, -p1.z);
            if (horizontal > 1e-12)
                r = r * RotationZ(dx / horizontal, dy / horizontal);
            if (length > 1e-12)
                r = r * RotationY(horizontal / length, -dz / length);
            return r;
        }

        public static Matrix34 FromTwoPointsInvers(Vector2 p1, Vector2 p2)
        {
            return FromTwoPointsInvers(new Vector3(p1), new Vector3(p2));
        }

        /// <summary>
        /// Local to world: the inverse of FromTwoPointsInvers.
        /// </summary>
        public static Matrix34 FromTwoPoints(Vector3 p1, Vector3 p2)
        {
            return Invert(FromTwoPointsInvers(p1, p2));
        }

        public static Matrix34 FromTwoPoints(Vector2 p1, Vector2 p2)
        {
            return FromTwoPoints(new Vector3(p1), new Vector3(p2));
        }

        #endregion

        public override string ToString()
        {
            return string.Format("[{0}, {1}, {2}, {3}; {4}, {5}, {6}, {7}; {8}, {9}, {10}, {11}]",
                m[0, 0], m[0, 1], m[0, 2], m[0, 3], m[1, 0], m[1, 1], m[1, 2], m[1, 3],
                m[2, 0], m[2, 1], m[2, 2], m[2, 3]);
        }
    }
}
