using System.Collections.Generic;

namespace A
{
    /// <summary>
    /// A border edge L of one element on which border edges il of other elements lie (ends inside
    /// it): the element of L is split at their ends so that the mesh joins there.
    /// </summary>
    internal class RV
    {
        public MeshEdge L;
        public List<MeshEdge> il;

        public RV(MeshEdge edge, List<MeshEdge> edgesOnIt)
        {
            L = edge;
            il = edgesOnIt;
        }
    }
}
