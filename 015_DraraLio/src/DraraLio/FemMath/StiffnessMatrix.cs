using System;

namespace DraraLio.FemMath
{
    /// <summary>
    /// Stiffness matrix solved directly: Cholesky factorisation S = L·Lᵀ on the envelope (skyline)
    /// of the lower triangle, then forward and back substitution. The envelope of row i runs from
    /// its first non-zero column to the diagonal, so a small bandwidth (see OptimiceBandWidth)
    /// keeps it small.
    /// </summary>
    public class StiffnessMatrix : StiffnessMatrixBase
    {
        public StiffnessMatrix()
        {
        }

        public override int Solve(FemVector x, FemVector b, double tolerance, int maxIterations, bool useStartValues)
        {
            int n = Rows;
            // first[i]: first column of the envelope of row i; rowsEnv[i][k] holds column first[i]+k.
            int[] first = new int[n + 1];
            double[][] env = new double[n + 1][];
            for (int i = 1; i <= n; i++)
            {
                int[] cols;
                double[] vals;
                GetRow(i, out cols, out vals);
                int f = i;
                foreach (int c in cols)
                {
                    f = Math.Min(f, c);
                }
                first[i] = f;
                env[i] = new double[i - f + 1];
                for (int k = 0; k < cols.Length; k++)
                {
                    if (cols[k] <= i)
                    {
                        env[i][cols[k] - f] = vals[k];
                    }
                }
            }
            // Row-wise envelope Cholesky: L[i,j] = (S[i,j] - Σ_k L[i,k]·L[j,k]) / L[j,j].
            for (int i = 1; i <= n; i++)
            {
                double[] ri = env[i];
                int fi = first[i];
                for (int j = fi; j < i; j++)
                {
                    double[] rj = env[j];
                    int fj = first[j];
                    int k0 = Math.Max(fi, fj);
                    double sum = ri[j - fi];
                    for (int k = k0; k < j; k++)
                    {
                        sum -= ri[k - fi] * rj[k - fj];
                    }
                    ri[j - fi] = sum / rj[j - fj];
                }
                double diag = ri[i - fi];
                for (int k = fi; k < i; k++)
                {
                    diag -= ri[k - fi] * ri[k - fi];
                }
                if (diag <= 0.0)
                {
                    throw new Exception("The stiffness matrix is not positive definite (row " + i + ").");
                }
                ri[i - fi] = Math.Sqrt(diag);
                if (i % 1000 == 0)
                {
                    Report("Cholesky", i);
                }
            }
            // L·y = b
            double[] y = new double[n + 1];
            for (int i = 1; i <= n; i++)
            {
                double sum = b[i];
                int fi = first[i];
                for (int k = fi; k < i; k++)
                {
                    sum -= env[i][k - fi] * y[k];
                }
                y[i] = sum / env[i][i - fi];
            }
            // Lᵀ·x = y, column-oriented over the rows of L.
            for (int i = n; i >= 1; i--)
            {
                int fi = first[i];
                y[i] = y[i] / env[i][i - fi];
                for (int k = fi; k < i; k++)
                {
                    y[k] -= env[i][k - fi] * y[i];
                }
            }
            for (int i = 1; i <= n; i++)
            {
                x[i] = y[i];
            }
            return 1;
        }
    }
}
