using System;
using System.Runtime.Serialization;

namespace Brivelin.CyMath
{
    /// <summary>
    /// A 4x4 transformation matrix for row vectors: a point p becomes p * M, so the translation
    /// sits in row 3 ([3,0] .. [3,2]) and A * B applies A first, then B.
    /// </summary>
    [Serializable]
    public class Matrix4 : ICloneable, ISerializable
    {
        #region Member Variables

        /// <summary>
        /// Shared instance; must not be changed in place.
        /// </summary>
        public static readonly Matrix4 identityMatrix = new Matrix4();

        private double[,] m = new double[4, 4];

        #endregion

        #region Constructors

        /// <summary>
        /// Creates an identity matrix.
        /// </summary>
        public Matrix4()
        {
            InitIdentity();
        }

        public Matrix4(Matrix4 source)
        {
            CopyValuesFrom(source);
        }

        /// <summary>
        /// Takes the affine transform of a Matrix34 into row-vector form.
        /// </summary>
        public Matrix4(Matrix34 source)
        {
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 3; j++)
                    m[j, i] = source[j * 3 + i];
                m[3, i] = source[9 + i];
                m[i, 3] = 0.0;
            }
            m[3, 3] = 1.0;
        }

        /// <summary>
        /// The arguments are given in the usual written (column-vector) layout, one row of that
        /// layout after the other, so the translation is the fourth argument of the first three
        /// groups; they are stored transposed for the row-vector use of this class.
        /// </summary>
        public Matrix4(double m00, double m01, double m02, double m03,
                       double m10, double m11, double m12, double m13,
                       double m20, double m21, double m22, double m23,
                       double m30, double m31, double m32, double m33)
        {
            m[0, 0] = m00; m[1, 0] = m01; m[2, 0] = m02; m[3, 0] = m03;
            m[0, 1] = m10; m[1, 1] = m11; m[2, 1] = m12; m[3, 1] = m13;
            m[0, 2] = m20; m[1, 2] = m21; m[2, 2] = m22; m[3, 2] = m23;
            m[0, 3] = m30; m[1, 3] = m31; m[2, 3] = m32; m[3, 3] = m33;
        }

        protected Matrix4(SerializationInfo info, StreamingContext context)
        {
            double[] values = (double[])info.GetValue("m", typeof(double[]));
            for (int i = 0; i < 16; i++)
                m[i / 4, i % 4] = values[i];
        }

        #endregion

        #region Properties

        public double this[int row, int col]
        {
            get { return m[row, col]; }
            set { m[row, col] = value; }
        }

        /// <summary>
        /// The 16 values in the order of AsArray.
        /// </summary>
        public double this[int index]
        {
            get { return m[index / 4, index % 4]; }
            set { m[index / 4, index % 4] = value; }
        }

        /// <summary>
        /// The image of the origin.
        /// </summary>
        public Vector3 Origin
        {
            get { return new Vector3(m[3, 0], m[3, 1], m[3, 2]); }
        }

        public Vector3 XAxis
        {
            get { return new Vector3(m[0, 0], m[0, 1], m[0, 2]); }
        }

        public Vector3 YAxis
        {
            get { return new Vector3(m[1, 0], m[1, 1], m[1, 2]); }
        }

        public Vector3 ZAxis
        {
            get { return new Vector3(m[2, 0], m[2, 1], m[2, 2]); }
        }

        /// <summary>
        /// The 16 values row after row, as graphics interfaces take them.
        /// </summary>
        public double[] AsArray
        {
            get
            {
                double[] result = new double[16];
                for (int i = 0; i < 16; i++)
                    result[i] = m[i / 4, i % 4];
                return result;
            }
        }

        #endregion

        #region ICloneable, ISerializable, Copy

        public virtual object Clone()
        {
            return new Matrix4(this);
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("m", AsArray, typeof(double[]));
        }

        public void CopyValuesFrom(Matrix4 source)
        {
            Array.Copy(source.m, m, 16);
        }

        public void CopyValuesTo(Matrix4 destination)
        {
            destination.CopyValuesFrom(this);
        }

        /// <summary>
        /// The affine part as a Matrix34; the perspective column is dropped.
        /// </summary>
        public Matrix34 GetMatrix34()
        {
            Matrix34 result = new Matrix34();
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 3; j++)
                    result[j * 3 + i] = m[j, i];
                result[9 + i] = m[3, i];
            }
            return result;
        }

        #endregion

        #region Init

        public void InitIdentity()
        {
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    m[i, j] = (i == j) ? 1.0 : 0.0;
        }

        public void InitTranslated(double dx, double dy, double dz)
        {
            InitIdentity();
            m[3, 0] = dx;
            m[3, 1] = dy;
            m[3, 2] = dz;
        }

        public void InitTranslated(Vector3 t)
        {
            InitTranslated(t.x, t.y, t.z);
        }

        /// <summary>
        /// Makes this the frame with the given origin and axes: local (x, y, z) maps to
        /// origin + x*xAxis + y*yAxis + z*zAxis (rows are the axes, the last row the origin, as
        /// InitTranslated).
        /// </summary>
        public void SetCoordinateSystem(Vector3 origin, Vector3 xAxis, Vector3 yAxis, Vector3 zAxis)
        {
            InitIdentity();
            Vector3[] rows = { xAxis, yAxis, zAxis, origin };
            for (int i = 0; i < 4; i++)
            {
                m[i, 0] = rows[i].x;
                m[i, 1] = rows[i].y;
                m[i, 2] = rows[i].z;
            }
        }

        public void InitScaled(double sx, double sy, double sz)
        {
            InitIdentity();
            m[0, 0] = sx;
            m[1, 1] = sy;
            m[2, 2] = sz;
        }

        /// <summary>
        /// Counter-clockwise rotation (right hand) by angle radians about the x axis.
        /// </summary>
        public void InitXRotated(double angle)
        {
            double s = Math.Sin(angle), c = Math.Cos(angle);
            InitIdentity();
            m[1, 1] = c; m[1, 2] = s;
            m[2, 1] = -s; m[2, 2] = c;
        }

        public void InitYRotated(double angle)
        {
            double s = Math.Sin(angle), c = Math.Cos(angle);
            InitIdentity();
            m[0, 0] = c; m[0, 2] = -s;
            m[2, 0] = s; m[2, 2] = c;
        }

        public void InitZRotated(double angle)
        {
            double s = Math.Sin(angle), c = Math.Cos(angle);
            InitIdentity();
            m[0, 0] = c; m[0, 1] = s;
            m[1, 0] = -s; m[1, 1] = c;
        }

        /// <summary>
        /// Rotation about an axis through the origin (right hand; the axis is normalised here).
        /// </summary>
        public void InitAxisRotated(Vector3 axis, double angle)
        {
            InitAxisRotated(axis, Math.Sin(angle), Math.Cos(angle));
        }

        public void InitAxisRotated(Vector3 axis, double s, double c)
        {
            Vector3 a = axis.Normalized();
            double t = 1.0 - c;
            InitIdentity();
            // Rodrigues' rotation matrix, written transposed for row vectors.
            m[0, 0] = t * a.x * a.x + c;
            m[1, 0] = t * a.x * a.y - s * a.z;
            m[2, 0] = t * a.x * a.z + s * a.y;
            m[0, 1] = t * a.x * a.y + s * a.z;
            m[1, 1] = t * a.y * a.y + c;
            m[2, 1] = t * a.y * a.z - s * a.x;
            m[0, 2] = t * a.x * a.z - s * a.y;
            m[1, 2] = t * a.y * a.z + s * a.x;
            m[2, 2] = t * a.z * a.z + c;
        }

        /// <summary>
        /// Mirror at the plane through center whose normal is axis.
        /// </summary>
        public void InitMirrored(Vector3 center, Vector3 axis)
        {
            Vector3 n = axis.Normalized();
            InitMirrored(n, n.DotProduct(center));
        }

        /// <summary>
        /// Mirror at the plane (points p with normal·p = D).
        /// </summary>
        public void InitMirrored(Plane plane)
        {
            Vector3 n = plane.Normal.Normalized();
            InitMirrored(n, plane.D / plane.Normal.Length);
        }

        private void InitMirrored(Vector3 n, double d)
        {
            // p' = p - 2 (n·p - d) n, written for row vectors.
            InitIdentity();
            double[] nv = { n.x, n.y, n.z };
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 3; j++)
                    m[i, j] -= 2.0 * nv[i] * nv[j];
                m[3, i] = 2.0 * d * nv[i];
            }
        }

        /// <summary>
        /// Rotation that turns the given coordinate axis onto normal.
        /// </summary>
        public void InitNormalRotated(Util.AxisType axis, Vector3 normal)
        {
            Vector3 from = axis == Util.AxisType.XAxis ? Vector3.unitX
                : axis == Util.AxisType.YAxis ? Vector3.unitY : Vector3.unitZ;
            Vector3 to = normal.Normalized();
            Vector3 cross = from.CrossProduct(to);
            double s = cross.Length;
            double c = from.DotProduct(to);
            if (s < 1e-12)
            {
                InitIdentity();
                if (c < 0.0)
                {
                    // Half turn about an axis perpendicular to from.
                    InitAxisRotated(from.Perpendicular(), 0.0, -1.0);
                }
                return;
            }
            InitAxisRotated(cross, s, c);
        }

        #endregion

        #region Concatenation

        /// <summary>
        /// this = this * mat: mat is applied after the present transform.
        /// </summary>
        public void PostConcat(Matrix4 mat)
        {
            CopyValuesFrom(Multiply(this, mat));
        }

        /// <summary>
        /// this = mat * this: mat is applied before the present transform.
        /// </summary>
        public void PreConcat(Matrix4 mat)
        {
            CopyValuesFrom(Multiply(mat, this));
        }

        public void PostTranslate(Vector3 t)
        {
            m[3, 0] += t.x * m[3, 3];
            m[3, 1] += t.y * m[3, 3];
            m[3, 2] += t.z * m[3, 3];
            m[0, 0] += m[0, 3] * t.x; m[0, 1] += m[0, 3] * t.y; m[0, 2] += m[0, 3] * t.z;
            m[1, 0] += m[1, 3] * t.x; m[1, 1] += m[1, 3] * t.y; m[1, 2] += m[1, 3] * t.z;
            m[2, 0] += m[2, 3] * t.x; m[2, 1] += m[2, 3] * t.y; m[2, 2] += m[2, 3] * t.z;
        }

        /// <summary>
        /// Scales by (sx, sy, sz) after the present transform.
        /// </summary>
        public void PostScale(double sx, double sy, double sz)
        {
            PostConcat(Scaling(sx, sy, sz));
        }

        public void PreTranslate(Vector3 t)
        {
            Matrix4 tm = Translation(t.x, t.y, t.z);
            PreConcat(tm);
        }

        public static Matrix4 Multiply(Matrix4 a, Matrix4 b)
        {
            Matrix4 r = new Matrix4();
            for (int i = 0; i < 4; i++)
            {
                for (int j = 0; j < 4; j++)
                {
                    double sum = 0.0;
                    for (int k = 0; k < 4; k++)
                        sum += a.m[i, k] * b.m[k, j];
                    r.m[i, j] = sum;
                }
            }
            return r;
        }

        /// <summary>
        /// The transformed point.
        /// </summary>
        public static Vector3 Multiply(Matrix4 mat, Vector3 v)
        {
            return v.Transformed(mat);
        }

        public static Matrix4 operator *(Matrix4 a, Matrix4 b)
        {
            return Multiply(a, b);
        }

        public static Vector3 operator *(Matrix4 mat, Vector3 v)
        {
            return v.Transformed(mat);
        }

        public Matrix4 Transposed()
        {
            Matrix4 r = new Matrix4();
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    r.m[i, j] = m[j, i];
            return r;
        }

        #endregion

        #region Inverse

        public double Determinant()
        {
            return Det(m, 4);
        }

        private static double Det(double[,] a, int n)
        {
            double[,] b = (double[,])a.Clone();
            double det = 1.0;
            for (int c = 0; c < n; c++)
            {
                int p = c;
                for (int r = c + 1; r < n; r++)
                    if (Math.Abs(b[r, c]) > Math.Abs(b[p, c])) p = r;
                if (b[p, c] == 0.0)
                    return 0.0;
                if (p != c)
                {
                    for (int k = 0; k < n; k++) { double t = b[c, k]; b[c, k] = b[p, k]; b[p, k] = t; }
                    det = -det;
                }
                det *= b[c, c];
                for (int r = c + 1; r < n; r++)
                {
                    double f = b[r, c] / b[c, c];
                    for (int k = c; k < n; k++) b[r, k] -= f * b[c, k];
                }
            }
            return det;
        }

        /// <summary>
        /// The inverse by Gauss-Jordan elimination; a singular matrix gives the identity.
        /// </summary>
        public Matrix4 Inverse()
        {
            double[,] a = (double[,])m.Clone();
            Matrix4 inv = new Matrix4();
            double[,] b = inv.m;
            for (int c = 0; c < 4; c++)
            {
                int p = c;
                for (int r = c + 1; r < 4; r++)
                    if (Math.Abs(a[r, c]) > Math.Abs(a[p, c])) p = r;
                if (Math.Abs(a[p, c]) < 1e-300)
                    return new Matrix4();
                if (p != c)
                {
                    for (int k = 0; k < 4; k++)
                    {
                        double t = a[c, k]; a[c, k] = a[p, k]; a[p, k] = t;
                        t = b[c, k]; b[c, k] = b[p, k]; b[p, k] = t;
                    }
                }
                double d = a[c, c];
                for (int k = 0; k < 4; k++) { a[c, k] /= d; b[c, k] /= d; }
                for (int r = 0; r < 4; r++)
                {
                    if (r == c) continue;
                    double f = a[r, c];
                    if (f == 0.0) continue;
                    for (int k = 0; k < 4; k++) { a[r, k] -= f * a[c, k]; b[r, k] -= f * b[c, k]; }
                }
            }
            return inv;
        }

        public void Invert()
        {
            CopyValuesFrom(Inverse());
        }

        #endregion

        #region Factories

        public static Matrix4 Translation(double dx, double dy, double dz)
        {
            Matrix4 r = new Matrix4();
            r.InitTranslated(dx, dy, dz);
            return r;
        }

        public static Matrix4 Translation(Vector3 t)
        {
            return Translation(t.x, t.y, t.z);
        }

        public static Matrix4 Scaling(double sx, double sy, double sz)
        {
            Matrix4 r = new Matrix4();
            r.InitScaled(sx, sy, sz);
            return r;
        }

        /// <summary>
        /// Frame rotation like Matrix34.RotationX: turns the point by minus the angle whose cosine
        /// and sine are given, so the direction (0, cos, sin) lands on the y axis.
        /// </summary>
        public static Matrix4 RotationX(double cos, double sin)
        {
            Matrix4 r = new Matrix4();
            r.InitXRotated(-Math.Atan2(sin, cos));
            return r;
        }

        public static Matrix4 RotationY(double cos, double sin)
        {
            Matrix4 r = new Matrix4();
            r.InitYRotated(-Math.Atan2(sin, cos));
            return r;
        }

        public static Matrix4 RotationZ(double cos, double sin)
        {
            Matrix4 r = new Matrix4();
            r.InitZRotated(-Math.Atan2(sin, cos));
            return r;
        }

        public static Matrix4 RotationX(double angle)
        {
            return RotationX(Math.Cos(angle), Math.Sin(angle));
        }

        public static Matrix4 RotationY(double angle)
        {
            return RotationY(Math.Cos(angle), Math.Sin(angle));
        }

        public static Matrix4 RotationZ(double angle)
        {
            return RotationZ(Math.Cos(angle), Math.Sin(angle));
        }

        /// <summary>
        /// Rotation by angle (right hand) about the axis through center.
        /// </summary>
        public static Matrix4 Rotation(Vector3 center, Vector3 axis, double angle)
        {
            return Rotation(center, axis, Math.Sin(angle), Math.Cos(angle));
        }

        public static Matrix4 Rotation(Vector3 center, Vector3 axis, double sinAngle, double cosAngle)
        {
            Matrix4 r = Translation(-center.x, -center.y, -center.z);
            Matrix4 rot = new Matrix4();
            rot.InitAxisRotated(axis, sinAngle, cosAngle);
            r.PostConcat(rot);
            r.PostTranslate(center);
            return r;
        }

        public static Matrix4 Mirror(Plane plane)
        {
            Matrix4 r = new Matrix4();
            r.InitMirrored(plane);
            return r;
        }

        /// <summary>
        /// Splits an affine matrix into scale, translation, rotation (angles about x, y, z applied
        /// in that order) and perspective (the first three entries of the fourth column). Returns
        /// false if the matrix is singular.
        /// </summary>
        public static bool Decompose(Matrix4 mat, Vector3 scale, Vector3 translation, Vector3 rotation, Vector3 perspective)
        {
            if (Math.Abs(mat.m[3, 3]) < 1e-12)
                return false;
            double[,] a = new double[4, 4];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    a[i, j] = mat.m[i, j] / mat.m[3, 3];
            if (Math.Abs(Det(a, 3)) < 1e-12)
                return false;

            perspective.SetValues(a[0, 3], a[1, 3], a[2, 3]);
            translation.SetValues(a[3, 0], a[3, 1], a[3, 2]);

            Vector3[] row = new Vector3[3];
            for (int i = 0; i < 3; i++)
                row[i] = new Vector3(a[i, 0], a[i, 1], a[i, 2]);

            double sx = row[0].Normalize();
            double sy = row[1].Normalize();
            double sz = row[2].Normalize();
            // A left-handed basis is taken as a negative scale on all axes.
            if (row[0].DotProduct(row[1].CrossProduct(row[2])) < 0.0)
            {
                sx = -sx; sy = -sy; sz = -sz;
                row[0] = -row[0]; row[1] = -row[1]; row[2] = -row[2];
            }
            scale.SetValues(sx, sy, sz);

            // The rotation rows equal Rx * Ry * Rz of the Init*Rotated matrices.
            double ry = Math.Asin(Math.Max(-1.0, Math.Min(1.0, -row[0].z)));
            double rx, rz;
            if (Math.Cos(ry) > 1e-9)
            {
                rx = Math.Atan2(row[1].z, row[2].z);
                rz = Math.Atan2(row[0].y, row[0].x);
            }
            else
            {
                rx = Math.Atan2(-row[2].y, row[1].y);
                rz = 0.0;
            }
            rotation.SetValues(rx, ry, rz);
            return true;
        }

        #endregion

        public override string ToString()
        {
            return string.Format("[{0}, {1}, {2}, {3}; {4}, {5}, {6}, {7}; {8}, {9}, {10}, {11}; {12}, {13}, {14}, {15}]",
                m[0, 0], m[0, 1], m[0, 2], m[0, 3], m[1, 0], m[1, 1], m[1, 2], m[1, 3],
                m[2, 0], m[2, 1], m[2, 2], m[2, 3], m[3, 0], m[3, 1], m[3, 2], m[3, 3]);
        }
    }
}
