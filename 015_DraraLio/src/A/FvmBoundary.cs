using System.Drawing;
using DraraLio.FVM;

namespace A
{
    /// <summary>
    /// A boundary of the FVM solver, set by its IFvmBoundary calls: Kind, Temperature, surface
    /// Conductance (1/Rs), HeatFlux. Direction is the boundary's direction and Solver the solver
    /// it was added to.
    /// </summary>
    class FvmBoundary : IFvmBoundary, IFvmCellData
    {
        internal FvmBoundaryKind Kind = FvmBoundaryKind.Adiabatic;
        internal double Temperature;
        internal double Conductance;
        internal double HeatFlux;
        internal PointF Direction;
        internal FvmHeatSolver2D Solver;
        Color m_FillColor = Color.LightGray;

        public FvmBoundary()
        {
        }

        public void SetAsAdiabat()
        {
            Kind = FvmBoundaryKind.Adiabatic;
            Conductance = 0;
            HeatFlux = 0;
        }

        /// <summary>
        /// A surface resistance of (nearly) zero fixes the temperature t; else t is the ambient
        /// temperature behind the resistance Rs.
        /// </summary>
        public void SetAsRobin(double t, double Rs)
        {
            Temperature = t;
            if (Rs < 1e-8)
            {
                Kind = FvmBoundaryKind.FixedTemperature;
                Conductance = 0;
            }
            else
            {
                Kind = FvmBoundaryKind.Convection;
                Conductance = 1 / Rs;
            }
        }

        public void SetHeatFlux(double q)
        {
            Kind = FvmBoundaryKind.HeatFlux;
            HeatFlux = q;
        }

        public Color FillColor { get { return m_FillColor; } set { m_FillColor = value; } }
    }
}
