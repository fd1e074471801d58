/*
 * Holds a tridiagonal linear system and solves it by one of two forward-elimination and
 * back-substitution schemes. TridiagonalSolver owns a TridiagonalMatrix and an Rhs and a Solution
 * array, all of one length: callers fill the three bands and Rhs, then Solve writes Solution.
 * Reset can shrink the logical size but never enlarges the arrays, so it needs a size no larger
 * than the one given at construction. After Dispose, every member that reads Matrix throws a
 * NullReferenceException.
 */
using System;
using A;

namespace A
{
    class TridiagonalSolver : IDisposable
    {
        /// <summary>
        /// The tridiagonal matrix.
        /// </summary>
        public TridiagonalMatrix Matrix;
        public double[] Solution;
        public double[] Rhs;

        public TridiagonalSolver(int size)
        {
            Matrix = new TridiagonalMatrix(size);
            Solution = new double[size];
            Rhs = new double[size];
        }

        /// <summary>
        /// Zeroes only the first size entries; Matrix.Size becomes size, so a later Solve works on
        /// that leading block alone.
        /// </summary>
        public void Reset(int size)
        {
            Matrix.Reset(size);

            for (int i = 0; i < size; i++)
            {
                Rhs[i] = Solution[i] = 0;
            }
        }

        public void Solve()
        {
            Matrix.Solve(Rhs, Solution);
        }

        public static void Clear(double[] values)
        {
            for (int i = 0; i < values.Length; i++)
                values[i] = 0;
        }

        #region IDisposable 成员

        public void Dispose()
        {
            Matrix = null;
            Solution = null;
            Rhs = null;
        }

        #endregion

        public int Size
        {
            get { return Matrix.Size; }
        }

        public void Initialize()
        {

        }

        public void Assemble()
        {


        }


        public void Finish()
        {
        }
    }

    class TridiagonalMatrix
    {
        private int m_Size;
        public double[] Lower;
        public double[] Diagonal;
        public double[] Upper;


        public TridiagonalMatrix(int size)
        {
            Lower = new double[size];
            Diagonal = new double[size];
            Upper = new double[size];
            m_Size = size;
        }

        public int Size
        {
            get { return m_Size; }
        }

        public void Reset(int size)
        {
            m_Size = size;

            for (int i = 0; i < size; i++)
            {
                Lower[i] = Diagonal[i] = Upper[i] = 0.0;
            }
        }

        public void Solve(double[] rhs, double[] result)
        {
            TridiagonalMatrix.SolveThomas(Size, Lower, Diagonal, Upper, rhs, result);
        }

        /// <summary>
        /// Row i reads lower[i]*x[i-1] + diag[i]*x[i] + upper[i]*x[i+1] = rhs[i]; lower[0] and
        /// upper[n-1] are never read. There is no pivoting, and diag and rhs are overwritten, so
        /// refill them before solving again. Example n=2, diag=[2,2], upper[0]=1, lower[1]=1,
        /// rhs=[3,3]: b=0.5, diag[1]=1.5, rhs[1]=1.5, result=[1,1].
        /// </summary>
        public static void SolveThomas(int n, double[] lower, double[] diag, double[] upper, double[] rhs, double[] result)
        {
            for (int i = 1; i < n; i++)
            {
                double b = lower[i] / diag[i - 1];
                diag[i] = diag[i] - b * upper[i - 1];
                rhs[i] = rhs[i] - b * rhs[i - 1];
            }

            result[n - 1] = rhs[n - 1] / diag[n - 1];
            for (int j = n - 2; j >= 0; j--)
            {
                result[j] = (rhs[j] - upper[j] * result[j + 1]) / diag[j];
            }
        }

        public static void SolveSweep(int n, double[] lower, double[] diag, double[] upper, double[] rhs, double[] result)
        {
            double[] c = new double[n];
            double[] d = new double[n];
            // c and d start from row 0, scaled by its diagonal. lower[0] is never read.
            c[0] = -upper[0] / diag[0];
            d[0] = rhs[0] / diag[0];

            // Leaves the inputs untouched; each unknown is later rebuilt as x[i] = c[i]*x[i+1] +
            // d[i].
            for (int i = 1; i < n; i++)
            {
                double b = diag[i] + lower[i] * c[i - 1];

                c[i] = -upper[i] / b;
                d[i] = (rhs[i] - lower[i] * d[i - 1]) / b;
            }

            // c[n-1] is never used, so upper[n-1] has no effect. With the example above,
            // d=[1.5,1], giving result=[1,1].
            result[n - 1] = d[n - 1];
            for (int j = n - 2; j >= 0; j--)
            {
                result[j] = c[j] * result[j + 1] + d[j];
            }

            c = null;
            d = null;
        }
    }
}
