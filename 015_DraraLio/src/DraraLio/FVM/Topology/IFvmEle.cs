using System;
using System.Drawing;

namespace DraraLio.FVM.Topology
{
    public interface IFvmEle
    {
        Boolean GetCenterCoord(IFvmHeat2D solver, ref PointF p);
        /// <summary>
        /// Fills the drawing box corners; the Boolean tells whether this worked.
        /// </summary>
        Boolean GetPlotCoords(IFvmHeat2D solver, ref PointF minP, ref PointF maxP);
        Boolean GetCoords(IFvmHeat2D solver, out double minX, out double minY, out double maxX, out double maxY);
        int I { get; }
        int J { get; }
    }
}
