using Brivelin.CyMath;

namespace A
{
    /// <summary>
    /// The two end planes of a collar beam axis (its Tag): L cuts the start, M the end.
    /// </summary>
    internal class CollarBeamEndPlanes
    {
        public PlanePN L;

        public PlanePN M;

        public CollarBeamEndPlanes(PlanePN startPlane, PlanePN endPlane)
        {
            L = startPlane;
            M = endPlane;
        }
    }
}
