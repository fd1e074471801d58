/*
 * Gives the grid-coordinate box covered by a boundary cell together with its parent cell. The box
 * spans both cells' index ranges and maps those indices through the grid's division distances.
 */
using System;
using DraraLio.FemMath;
using DraraLio.FVM.Topology;
using DraraLio.FVM;

namespace A
{
    /// <summary>
    /// A boundary condition cell together with its parent cell.
    /// </summary>
    class HeatBCCellPair : IFvmBCCellPair
    {
        private IFvmEle m_bcCell = null;
        private IFvmEle m_parent = null;

        public HeatBCCellPair(HeatCell parent, HeatCell bcCell)
        {
            m_parent = parent;
            m_bcCell = bcCell;
        }

        /// <summary>
        /// 取得Cell本身的坐标范围
        /// </summary>
        public bool GetCoords(IFvmHeat2D solver, out double minX, out double minY, out double maxX, out double maxY)
        {
            if (m_parent != null && m_bcCell != null)
            {
                // Taking min and max makes the box independent of which side the boundary cell
                // lies on. Example: bcCell I=3 and parent I=4 give minI=3 and maxI=4, so X runs
                // from DivisonDistancesX[2] to DivisonDistancesX[4].
                int minI = Math.Min(m_bcCell.I, m_parent.I);
                int minJ = Math.Min(m_bcCell.J, m_parent.J);
                int maxI = Math.Max(m_bcCell.I, m_parent.I);
                int maxJ = Math.Max(m_bcCell.J, m_parent.J);

                minX = solver.Grid.DivisonDistancesX[minI - 1];
                minY = solver.Grid.DivisonDistancesY[minJ - 1];
                maxX = solver.Grid.DivisonDistancesX[maxI];
                maxY = solver.Grid.DivisonDistancesY[maxJ];
                return true;
            }
            // The outputs are zeroed first, because out parameters must be set on every path.
            minX = minY = maxX = maxY = 0;
            if (m_bcCell != null)
            {
                return m_bcCell.GetCoords(solver, out minX, out minY, out maxX, out maxY);
            }
            // With no boundary cell, the box stays all zero and the call reports failure.
            return false;
        }

        #region IFvmBCCellPair 成员

        /// <summary>
        /// Boundary condition cell.
        /// </summary>
        public IFvmEle BCCell
        {
            get { return m_bcCell; }
        }

        /// <summary>
        /// Corrosponding Parent cell.
        /// </summary>
        public IFvmEle Parent
        {
            get { return m_parent; }
        }

        #endregion
    }
}
