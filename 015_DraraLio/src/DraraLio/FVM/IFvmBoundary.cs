/*
 * Declares a finite-volume boundary that can be set as adiabatic, as Robin with t and Rs, or as
 * heat flux q.
 */
namespace DraraLio.FVM
{
    public interface IFvmBoundary
    {
        void SetAsAdiabat();
        void SetAsRobin(double t, double Rs);
        void SetHeatFlux(double q);
    }
}
