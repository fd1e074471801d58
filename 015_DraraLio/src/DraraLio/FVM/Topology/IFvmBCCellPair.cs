/*
 * Pairs a boundary cell with its parent cell and reports the pair's min and max coordinates
 * through a given solver.
 */
using System;

namespace DraraLio.FVM.Topology
{
    public interface IFvmBCCellPair
    {
        Boolean GetCoords(IFvmHeat2D solver, out double minX, out double minY, out double maxX, out double maxY);
        IFvmEle BCCell { get; }
        IFvmEle Parent { get; }
    }
}
