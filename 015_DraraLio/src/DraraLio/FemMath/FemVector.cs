using System;

namespace DraraLio.FemMath
{
    /// <summary>
    /// Vector of doubles indexed from 1 to Count, as the FEM tables and solvers use it.
    /// </summary>
    [Serializable]
    public class FemVector
    {
        private double[] values;

        /// <summary>
        /// Free slot for the caller (node number, neighbour list, ...).
        /// </summary>
        public object tag;

        public FemVector()
        {
            values = new double[0];
        }

        public FemVector(int count)
        {
            values = new double[count];
        }

        public FemVector(double x, double y)
        {
            values = new double[] { x, y };
        }

        public FemVector(double x, double y, double z)
        {
            values = new double[] { x, y, z };
        }

        public FemVector(FemVector source)
        {
            values = (double[])source.values.Clone();
            tag = source.tag;
        }

        /// <summary>
        /// Value i, 1 ≤ i ≤ Count.
        /// </summary>
        public double this[int i]
        {
            get { return values[i - 1]; }
            set { values[i - 1] = value; }
        }

        public int Count
        {
            get { return values.Length; }
        }

        public bool IsEmpty
        {
            get { return values.Length == 0; }
        }

        /// <summary>
        /// Resizes the vector to count zeros.
        /// </summary>
        public void Init(int count)
        {
            values = new double[count];
        }

        public void fill_zero()
        {
            Array.Clear(values, 0, values.Length);
        }

        public FemVector Clone()
        {
            return new FemVector(this);
        }

        /// <summary>
        /// Euclidean length.
        /// </summary>
        public double CalcLength()
        {
            return Math.Sqrt(DotProduct(this, this));
        }

        public double X
        {
            get { return values[0]; }
            set { values[0] = value; }
        }

        public double Y
        {
            get { return values[1]; }
            set { values[1] = value; }
        }

        public double Z
        {
            get { return values[2]; }
            set { values[2] = value; }
        }

        /// <summary>
        /// Scales this vector to length 1 and returns the length it had.
        /// </summary>
        public double Normalize()
        {
            double length = CalcLength();
            for (int i = 0; i < values.Length; i++)
            {
                values[i] /= length;
            }
            return length;
        }

        /// <summary>
        /// Adds other to this vector.
        /// </summary>
        public void Addition(FemVector other)
        {
            for (int i = 0; i < values.Length; i++)
            {
                values[i] += other.values[i];
            }
        }

        public void MultWithScalar(double factor)
        {
            for (int i = 0; i < values.Length; i++)
            {
                values[i] *= factor;
            }
        }

        public FemVector Normalized()
        {
            FemVector result = new FemVector(this);
            double length = CalcLength();
            for (int i = 0; i < values.Length; i++)
            {
                result.values[i] = values[i] / length;
            }
            return result;
        }

        /// <summary>
        /// The point halfway between this and other.
        /// </summary>
        public FemVector CreateMiddel(FemVector other)
        {
            FemVector result = new FemVector(values.Length);
            for (int i = 0; i < values.Length; i++)
            {
                result.values[i] = 0.5 * (values[i] + other.values[i]);
            }
            return result;
        }

        public double DistanceTo(FemVector other)
        {
            return Subtract(other, this).CalcLength();
        }

        public static FemVector Addition(FemVector a, FemVector b)
        {
            FemVector result = new FemVector(a.values.Length);
            for (int i = 0; i < a.values.Length; i++)
            {
                result.values[i] = a.values[i] + b.values[i];
            }
            return result;
        }

        /// <summary>
        /// a - b.
        /// </summary>
        public static FemVector Subtract(FemVector a, FemVector b)
        {
            FemVector result = new FemVector(a.values.Length);
            for (int i = 0; i < a.values.Length; i++)
            {
                result.values[i] = a.values[i] - b.values[i];
            }
            return result;
        }

        public static double DotProduct(FemVector a, FemVector b)
        {
            double sum = 0;
            for (int i = 0; i < a.values.Length; i++)
            {
                sum += a.values[i] * b.values[i];
            }
            return sum;
        }

        /// <summary>
        /// a × b of two 3-vectors.
        /// </summary>
        public static FemVector CrossProduct(FemVector a, FemVector b)
        {
            return new FemVector(
                a[2] * b[3] - a[3] * b[2],
                a[3] * b[1] - a[1] * b[3],
                a[1] * b[2] - a[2] * b[1]);
        }

        /// <summary>
        /// a · (b × c), the signed volume of the spanned parallelepiped.
        /// </summary>
        public static double ScalarTripleProduct(FemVector a, FemVector b, FemVector c)
        {
            return DotProduct(a, CrossProduct(b, c));
        }

        /// <summary>
        /// Signed distance of point from the plane through planePoint with the given normal.
        /// </summary>
        public static double GetDistancePlanePoint(FemVector planePoint, FemVector normal, FemVector point)
        {
            return DotProduct(normal, Subtract(point, planePoint)) / normal.CalcLength();
        }
    }
}
