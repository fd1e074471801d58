using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace DraraLio.FemMath
{
    /// <summary>
    /// The global stiffness matrix of a FEM net (square, symmetric, indexed from 1) and the solve
    /// of S·x = b. Only the entries that are not zero are stored, row by row, so a net of many
    /// nodes needs memory in proportion to its elements, not to the square of its nodes. Reading
    /// an entry never stored gives 0; writing 0 removes the entry.
    /// </summary>
    public abstract class StiffnessMatrixBase
    {
        /// <summary>
        /// How the equation system is solved. Only solv_dynamicLineMatrixCGIte selects the
        /// iterative matrix (StiffnessMatrixSLI); every other value selects StiffnessMatrix.
        /// </summary>
        public enum SolverType
        {
            solv_default = 0,
            solv_dynamicLineMatrixCGIte = 1,
            Skyline = 2,
            ManagedCholesky = 3,
            NativeMoluxCholesky = 4,
        }

        private Dictionary<int, double>[] rows = new Dictionary<int, double>[0];
        private int columns;

        public event MeFemThermEvents.OnCalculateEventHandler OnCalculate;

        /// <summary>
        /// When set, progress goes to this worker (and its cancellation stops the solve) instead
        /// of the OnCalculate event.
        /// </summary>
        public BackgroundWorker Worker { get; set; }

        /// <summary>
        /// The arguments of the worker's job; marked Cancel when the solve is cancelled.
        /// </summary>
        internal DoWorkEventArgs WorkerArgs { get; set; }

        public double this[int i, int j]
        {
            get
            {
                double value;
                return rows[i - 1].TryGetValue(j, out value) ? value : 0.0;
            }
            set
            {
                if (j < 1 || j > columns)
                {
                    throw new IndexOutOfRangeException();
                }
                if (value == 0.0)
                {
                    rows[i - 1].Remove(j);
                }
                else
                {
                    rows[i - 1][j] = value;
                }
            }
        }

        public int Rows
        {
            get { return rows.Length; }
        }

        /// <summary>
        /// Sizes the matrix to rowCount × columnCount zeros.
        /// </summary>
        public void Init(int rowCount, int columnCount)
        {
            rows = new Dictionary<int, double>[rowCount];
            for (int i = 0; i < rowCount; i++)
            {
                rows[i] = new Dictionary<int, double>();
            }
            columns = columnCount;
        }

        public void fill_zero()
        {
            foreach (Dictionary<int, double> row in rows)
            {
                row.Clear();
            }
        }

        /// <summary>
        /// Solves S·x = b. x holds the start values on entry (when useStartValues is set, else it
        /// starts from zero) and the solution on return. Returns the iterations taken.
        /// </summary>
        public abstract int Solve(FemVector x, FemVector b, double tolerance, int maxIterations, bool useStartValues);

        /// <summary>
        /// The columns and values of row i (1-based), sorted by column, as 1-based columns.
        /// </summary>
        protected internal void GetRow(int i, out int[] cols, out double[] vals)
        {
            Dictionary<int, double> row = rows[i - 1];
            cols = new int[row.Count];
            vals = new double[row.Count];
            row.Keys.CopyTo(cols, 0);
            row.Values.CopyTo(vals, 0);
            Array.Sort(cols, vals);
        }

        /// <summary>
        /// Reports progress to the worker (checking its cancellation) or to the event.
        /// </summary>
        protected void Report(string description, object data)
        {
            MeFemEventArgs args = new MeFemEventArgs(description, this, data);
            if (Worker != null)
            {
                if (Worker.CancellationPending)
                {
                    if (WorkerArgs != null)
                    {
                        WorkerArgs.Cancel = true;
                    }
                    throw new OperationCanceledException();
                }
                if (Worker.WorkerReportsProgress)
                {
                    Worker.ReportProgress(0, args);
                }
            }
            else
            {
                MeFemThermEvents.OnCalculateEventHandler handler = OnCalculate;
                if (handler != null)
                {
                    handler(args);
                }
            }
        }
    }
}
