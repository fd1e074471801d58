using System.Collections.Generic;
using Brivelin.CyMath;
using GarmeZo;

namespace A
{
    /// <summary>
    /// One roof surface in the edge matching of CalcRoofEdgeInfo: verge flag, the surface, its
    /// plane normal and its edges.
    /// </summary>
    class EdgeMatchSurface
    {
        public bool IsVerge;
        public GarmeZoSurface Surface;
        public Vector3 PlaneNormal;
        public List<EdgeMatchEdge> Edges = new List<EdgeMatchEdge>();

        public EdgeMatchSurface(bool isVerge, GarmeZoSurface surface, Vector3 planeNormal)
        {
            IsVerge = isVerge;
            Surface = surface;
            PlaneNormal = planeNormal;
        }
    }
}
