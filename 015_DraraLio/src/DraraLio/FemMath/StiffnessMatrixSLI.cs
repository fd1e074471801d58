/*
 * Solves S·x = b with preconditioned conjugate gradients over copies of the sparse rows. Solve
 * first takes each row as sorted column and value arrays along with its inverse diagonal, then
 * iterates on its own arrays indexed 1..n, where slot 0 is unused. Multiply and Dot do all the
 * matrix and vector work. The solution is copied into x only after the loop, so a cancellation
 * raised by Report inside the loop leaves x as it was.
 */
using System;

namespace DraraLio.FemMath
{
    /// <summary>
    /// Stiffness matrix of dynamic lines (only the non-zero entries of each row), solved
    /// iteratively by the conjugate gradient method with a diagonal (Jacobi) preconditioner.
    /// Progress is reported with the iteration count as data.
    /// </summary>
    public class StiffnessMatrixSLI : StiffnessMatrixBase
    {
        public StiffnessMatrixSLI()
        {
        }

        public override int Solve(FemVector x, FemVector b, double tolerance, int maxIterations, bool useStartValues)
        {
            int n = Rows;
            int[][] cols = new int[n + 1][];
            double[][] vals = new double[n + 1][];
            double[] invDiag = new double[n + 1];
            for (int i = 1; i <= n; i++)
            {
                GetRow(i, out cols[i], out vals[i]);
                double d = this[i, i];
                // A zero diagonal falls back to 1, so that row is left unpreconditioned instead of
                // dividing by zero.
                invDiag[i] = d != 0.0 ? 1.0 / d : 1.0;
            }
            double[] xs = new double[n + 1];
            if (useStartValues)
            {
                for (int i = 1; i <= n; i++)
                {
                    xs[i] = x[i];
                }
            }
            double[] r = new double[n + 1];
            double[] z = new double[n + 1];
            double[] p = new double[n + 1];
            double[] q = new double[n + 1];
            Multiply(cols, vals, xs, q);
            double bNorm = 0;
            for (int i = 1; i <= n; i++)
            {
                r[i] = b[i] - q[i];
                z[i] = invDiag[i] * r[i];
                p[i] = z[i];
                bNorm += b[i] * b[i];
            }
            bNorm = Math.Sqrt(bNorm);
            // With b = 0 the norm is set to 1, so the test becomes absolute: the loop runs while
            // |r| > tolerance. For b = (3, 4), bNorm is 5, and a tolerance of 1e-10 stops the loop
            // once |r| ≤ 5e-10.
            if (bNorm == 0.0)
            {
                bNorm = 1.0;
            }
            double rz = Dot(r, z);
            int iteration = 0;
            // The loop also ends at maxIterations, whatever the residual is.
            while (iteration < maxIterations && Math.Sqrt(Dot(r, r)) / bNorm > tolerance)
            {
                iteration++;
                Multiply(cols, vals, p, q);
                double alpha = rz / Dot(p, q);
                for (int i = 1; i <= n; i++)
                {
                    xs[i] += alpha * p[i];
                    r[i] -= alpha * q[i];
                    z[i] = invDiag[i] * r[i];
                }
                double rzNew = Dot(r, z);
                // beta divides by the previous rz, so rz may be overwritten only after this line.
                double beta = rzNew / rz;
                rz = rzNew;
                for (int i = 1; i <= n; i++)
                {
                    p[i] = z[i] + beta * p[i];
                }
                if (iteration % 100 == 0)
                {
                    Report("CG", iteration);
                }
            }
            for (int i = 1; i <= n; i++)
            {
                x[i] = xs[i];
            }
            Report("CG", iteration);
            return iteration;
        }

        /// <summary>
        /// Computes result = S·v from the row copies; since rows start at 1, result.Length must be
        /// n + 1 and every column index must lie within v.
        /// </summary>
        private static void Multiply(int[][] cols, double[][] vals, double[] v, double[] result)
        {
            for (int i = 1; i < result.Length; i++)
            {
                double sum = 0;
                int[] c = cols[i];
                double[] a = vals[i];
                for (int k = 0; k < c.Length; k++)
                {
                    sum += a[k] * v[c[k]];
                }
                result[i] = sum;
            }
        }

        private static double Dot(double[] a, double[] b)
        {
            double sum = 0;
            for (int i = 1; i < a.Length; i++)
            {
                sum += a[i] * b[i];
            }
            return sum;
        }
    }
}
