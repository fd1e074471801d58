using DraraLio.FVM.Topology;

namespace DraraLio.FVM.Topology
{
    /// <summary>
    /// Structured Grid
    /// <para>按数塊区域定义. 子区域之间允许间断.</para>
    /// </summary>
    public class Grid2D
    {
        /// <summary>
        /// The distances of X divisons.
        /// </summary>
        internal double[] m_DivX = null;

        /// <summary>
        /// The distances of Y divisons.
        /// </summary>
        internal double[] m_DivY = null;
        /// <summary>
        /// Cells are stored 0-based as [i, j], one fewer per axis than there are grid lines, and a
        /// null entry marks an unused slot.
        /// </summary>
        internal A.HeatCell[,] m_Cells = null;
        internal int m_CellCountI;
        internal int m_CellCountJ;

        #region Functions -------------------------------------------------------------

        /// <summary>
        /// Initialize grid.
        /// </summary>
        /// <param name="nx">The number of X divisons.</param>
        /// <param name="ny">The number of Y divisons.</param>
        public Grid2D(int nx, int ny)
        {
            // nx is a count of grid lines, so there are nx - 1 cells. The coordinates start at
            // zero until they are filled in.
            m_DivX = new double[nx];
            m_DivY = new double[ny];
            InitializeCells(nx - 1, ny - 1);
        }

        /// <summary>
        /// Initialize grid.
        /// </summary>
        /// <param name="x">The distances of X divisons.</param>
        /// <param name="y">The distances of Y divisons.</param>
        public Grid2D(double[] x, double[] y)
        {
            // The arrays are kept, not copied, so a later change to x or y moves the grid.
            m_DivX = x;
            m_DivY = y;
            // An empty array gives a negative size, and array creation then throws.
            InitializeCells(x.Length - 1, y.Length - 1);
        }

        #endregion


        #region Functions -------------------------------------------------------------

        /// <summary>
        /// The distances of X divisons.
        /// </summary>
        public double[] DivisonDistancesX
        {
            get { return m_DivX; }
        }

        /// <summary>
        /// The distances of X divisons.
        /// </summary>
        public double[] DX
        {
            get { return m_DivX; }
        }

        /// <summary>
        /// The distances of Y divisons.
        /// </summary>
        public double[] DivisonDistancesY
        {
            get { return m_DivY; }
        }

        /// <summary>
        /// The distances of Y divisons.
        /// </summary>
        public double[] DY
        {
            get { return m_DivY; }
        }

        /// <summary>
        /// Initialize the grid element data.
        /// </summary>
        private void InitializeCells(int ni, int nj)
        {
            m_Cells = new A.HeatCell[ni, nj];

            // Initilize all element to unused (null).
            for (int j = 0; j < nj; j++)
            {
                for (int i = 0; i < ni; i++)
                {
                    m_Cells[i, j] = null;
                }
            }
            m_CellCountI = ni;
            m_CellCountJ = nj;
        }


        #endregion

        /// <summary>
        /// The number of X divisons.
        /// </summary>
        public int Ni
        {
            // Ni counts grid lines, not cells; Ni - 1 cells lie along X.
            get { return m_DivX.Length; }
        }
        /// <summary>
        /// The number of Y divisons.
        /// </summary>
        public int Nj
        {
            get { return m_DivY.Length; }
        }
    }
}
