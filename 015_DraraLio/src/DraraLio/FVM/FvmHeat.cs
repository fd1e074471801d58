using System.Drawing;
using A;

namespace DraraLio.FVM
{
    /// <summary>
    /// Makes the FVM solver, its materials and boundaries, which the library keeps internal, for
    /// callers that work through the public interfaces.
    /// </summary>
    public static class FvmHeat
    {
        public static IFvmHeat2D CreateHeatSolver2D()
        {
            return FvmHeatSolver2D.Create();
        }

        public static IFvmMaterial CreateMaterial()
        {
            return new HeatMaterial();
        }

        /// <summary>
        /// (x, y) is the direction of the boundary line.
        /// </summary>
        public static IFvmBoundary CreateBoundary(double x, double y)
        {
            FvmBoundary boundary = new FvmBoundary();
            boundary.Direction = new PointF((float)x, (float)y);
            return boundary;
        }
    }
}
