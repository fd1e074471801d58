using DraraLio.FemMath;

namespace A
{
    /// <summary>
    /// Rigid 3D transform: a rotation R and a translation t, applied to a point p as R·p + t.
    /// </summary>
    class RigidTransform
    {
        private readonly double[,] r = new double[3, 3];
        private readonly double[] t = new double[3];

        private RigidTransform()
        {
        }

        private static RigidTransform Rotation(double[,] m)
        {
            RigidTransform result = new RigidTransform();
            System.Array.Copy(m, result.r, 9);
            return result;
        }

        /// <summary>
        /// Rotation about the x axis by angle (radians).
        /// </summary>
        public static RigidTransform RotationX(double angle)
        {
            double c = System.Math.Cos(angle), s = System.Math.Sin(angle);
            return Rotation(new double[,] { { 1, 0, 0 }, { 0, c, -s }, { 0, s, c } });
        }

        /// <summary>
        /// Rotation about the y axis by angle (radians).
        /// </summary>
        public static RigidTransform RotationY(double angle)
        {
            double c = System.Math.Cos(angle), s = System.Math.Sin(angle);
            return Rotation(new double[,] { { c, 0, s }, { 0, 1, 0 }, { -s, 0, c } });
        }

        /// <summary>
        /// Rotation about the z axis by angle (radians).
        /// </summary>
        public static RigidTransform RotationZ(double angle)
        {
            double c = System.Math.Cos(angle), s = System.Math.Sin(angle);
            return Rotation(new double[,] { { c, -s, 0 }, { s, c, 0 }, { 0, 0, 1 } });
        }

        /// <summary>
        /// The transform a·b: b is applied first, then a.
        /// </summary>
        public static RigidTransform Multiply(RigidTransform a, RigidTransform b)
        {
            RigidTransform result = new RigidTransform();
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 3; j++)
                {
                    for (int k = 0; k < 3; k++)
                    {
                        result.r[i, j] += a.r[i, k] * b.r[k, j];
                    }
                }
                result.t[i] = a.t[i];
                for (int k = 0; k < 3; k++)
                {
                    result.t[i] += a.r[i, k] * b.t[k];
                }
            }
            return result;
        }

        /// <summary>
        /// The transform into a local frame whose origin is the given point and whose z axis is
        /// the given normal: the point goes to (0,0,0), points along the normal to (0,0,z).
        /// </summary>
        public static RigidTransform ToLocalFrame(FemVector origin, FemVector normal)
        {
            FemVector ez = normal.Normalized();
            // Any axis not parallel to the normal gives the local x axis.
            FemVector helper = System.Math.Abs(ez[1]) < 0.9 ? new FemVector(1.0, 0.0, 0.0) : new FemVector(0.0, 1.0, 0.0);
            FemVector ex = FemVector.CrossProduct(helper, ez).Normalized();
            FemVector ey = FemVector.CrossProduct(ez, ex);
            RigidTransform result = new RigidTransform();
            for (int j = 0; j < 3; j++)
            {
                result.r[0, j] = ex[j + 1];
                result.r[1, j] = ey[j + 1];
                result.r[2, j] = ez[j + 1];
            }
            for (int i = 0; i < 3; i++)
            {
                for (int k = 0; k < 3; k++)
                {
                    result.t[i] -= result.r[i, k] * origin[k + 1];
                }
            }
            return result;
        }

        /// <summary>
        /// The transformed point.
        /// </summary>
        public FemVector Apply(FemVector p)
        {
            FemVector result = new FemVector(3);
            for (int i = 0; i < 3; i++)
            {
                double sum = t[i];
                for (int k = 0; k < 3; k++)
                {
                    sum += r[i, k] * p[k + 1];
                }
                result[i + 1] = sum;
            }
            return result;
        }
    }
}
