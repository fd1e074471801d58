using Brivelin.CyMath;

namespace A
{
    /// <summary>
    /// The two end planes of a collar beam axis (its Tag): StartPlane cuts the start, EndPlane the end.
    /// </summary>
    internal class CollarBeamEndPlanes
    {
        public PlanePN StartPlane;

        public PlanePN EndPlane;

        public CollarBeamEndPlanes(PlanePN startPlane, PlanePN endPlane)
        {
            StartPlane = startPlane;
            EndPlane = endPlane;
        }
    }
}
