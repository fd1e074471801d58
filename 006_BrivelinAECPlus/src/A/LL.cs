using Brivelin.CyNcStruct.Lib3D;
using GarmeZo;

namespace A
{
    /// <summary>
    /// One surface edge in the edge matching of CalcRoofEdgeInfo: the edge, its info, its ray,
    /// its surface block, whether it is matched, and the ray of the edge it was matched with.
    /// </summary>
    class LL
    {
        public GarmeZoEdge fb;
        public GarmeZoEdgeInfo fc;
        public RayXYZ fd;
        public BL L;
        public bool fe;
        public RayXYZ M;

        public LL(GarmeZoEdge edge, GarmeZoEdgeInfo info, RayXYZ ray, BL block)
        {
            fb = edge;
            fc = info;
            fd = ray;
            L = block;
        }
    }
}
