/*
 * Keeps a dense matrix in a zero-based array and exposes it only through a 1-based indexer, so
 * entry (i, j) lives at values[i-1, j-1]. Row and column extraction copy entries into new 1-based
 * FemVector objects, and Clone copies the array so the copy shares no storage.
 */
using System;

namespace DraraLio.FemMath
{
    /// <summary>
    /// Dense matrix of doubles indexed from 1 (rows 1..Rows, columns 1..Columns).
    /// </summary>
    [Serializable]
    public class FemMatrix : ICloneable
    {
        private double[,] values;

        public FemMatrix(int rows, int columns)
        {
            values = new double[rows, columns];
        }

        public FemMatrix(int rows, int columns, double value)
            : this(rows, columns)
        {
            for (int i = 0; i < rows; i++)
            {
                for (int j = 0; j < columns; j++)
                {
                    values[i, j] = value;
                }
            }
        }

        public double this[int i, int j]
        {
            // Example: this[1, 1] reads values[0, 0]; an index of 0 or Rows + 1 throws from the
            // array.
            get { return values[i - 1, j - 1]; }
            set { values[i - 1, j - 1] = value; }
        }

        public int Rows
        {
            get { return values.GetLength(0); }
        }

        public int Columns
        {
            get { return values.GetLength(1); }
        }

        /// <summary>
        /// Column j as a vector of Rows values.
        /// </summary>
        public FemVector GetColumnVector(int j)
        {
            FemVector result = new FemVector(Rows);
            // Both sides are 1-based, so i maps directly into the FemVector index.
            for (int i = 1; i <= Rows; i++)
            {
                result[i] = this[i, j];
            }
            return result;
        }

        /// <summary>
        /// Row i as a vector of Columns values.
        /// </summary>
        public FemVector GetRowVector(int i)
        {
            FemVector result = new FemVector(Columns);
            for (int j = 1; j <= Columns; j++)
            {
                result[j] = this[i, j];
            }
            return result;
        }

        public object Clone()
        {
            FemMatrix result = new FemMatrix(Rows, Columns);
            // Replaces the array made by the constructor with a copy of the doubles, so writes to
            // the clone never reach this matrix.
            result.values = (double[,])values.Clone();
            return result;
        }
    }
}
