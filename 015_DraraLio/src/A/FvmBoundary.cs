using System.Drawing;
using DraraLio.FVM;

namespace A
{
    /// <summary>
    /// A boundary of the FVM solver, set by its IFvmBoundary calls: kind an, temperature al,
    /// surface conductance am (1/Rs), heat flux P. ao is the boundary's direction and b_ the solver
    /// it was added to.
    /// </summary>
    class FvmBoundary : IFvmBoundary, IFvmCellData
    {
        internal FvmBoundaryKind an = FvmBoundaryKind.Adiabatic;
        internal double al;
        internal double am;
        internal double P;
        internal PointF ao;
        internal FvmHeatSolver2D b_;
        Color m_FillColor = Color.LightGray;

        public FvmBoundary()
        {
        }

        public void SetAsAdiabat()
        {
            an = FvmBoundaryKind.Adiabatic;
            am = 0;
            P = 0;
        }

        /// <summary>
        /// A surface resistance of (nearly) zero fixes the temperature t; else t is the ambient
        /// temperature behind the resistance Rs.
        /// </summary>
        public void SetAsRobin(double t, double Rs)
        {
            al = t;
            if (Rs < 1e-8)
            {
                an = FvmBoundaryKind.FixedTemperature;
                am = 0;
            }
            else
            {
                an = FvmBoundaryKind.Convection;
                am = 1 / Rs;
            }
        }

        public void SetHeatFlux(double q)
        {
            an = FvmBoundaryKind.HeatFlux;
            P = q;
        }

        public Color FillColor { get { return m_FillColor; } set { m_FillColor = value; } }
    }
}
