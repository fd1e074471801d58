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

        public object Clone()
        {
            FemMatrix result = new FemMatrix(Rows, Columns);
            result.values = (double[,])values.Clone();
            return result;
        }
    }
}
