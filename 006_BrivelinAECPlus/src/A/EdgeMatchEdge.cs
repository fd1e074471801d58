using Brivelin.CyNcStruct.Lib3D;
using GarmeZo;

namespace A
{
    /// <summary>
    /// One surface edge in the edge matching of CalcRoofEdgeInfo: the edge, its info, its ray,
    /// its surface block, whether it is matched, and the ray of the edge it was matched with.
    /// </summary>
    class EdgeMatchEdge
    {
        public GarmeZoEdge Edge;
        public GarmeZoEdgeInfo Info;
        public RayXYZ Ray;
        public EdgeMatchSurface Block;
        public bool IsMatched;
        public RayXYZ MatchedRay;

        public EdgeMatchEdge(GarmeZoEdge edge, GarmeZoEdgeInfo info, RayXYZ ray, EdgeMatchSurface block)
        {
            Edge = edge;
            Info = info;
            Ray = ray;
            Block = block;
        }
    }
}
