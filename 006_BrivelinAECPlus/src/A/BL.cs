using System.Collections.Generic;
using Brivelin.CyMath;
using GarmeZo;

namespace A
{
    /// <summary>
    /// One roof surface in the edge matching of CalcRoofEdgeInfo: verge flag, the surface, its
    /// plane normal and its edges.
    /// </summary>
    class BL
    {
        public bool ff;
        public GarmeZoSurface fg;
        public Vector3 fh;
        public List<LL> L = new List<LL>();

        public BL(bool isVerge, GarmeZoSurface surface, Vector3 planeNormal)
        {
            ff = isVerge;
            fg = surface;
            fh = planeNormal;
        }
    }
}
