using System.Collections.Generic;

namespace A
{
    /// <summary>
    /// A border edge Edge of one element on which border edges EdgesOnIt of other elements lie (ends inside
    /// it): the element of Edge is split at their ends so that the mesh joins there.
    /// </summary>
    internal class BorderEdgeSplit
    {
        public MeshEdge Edge;
        public List<MeshEdge> EdgesOnIt;

        public BorderEdgeSplit(MeshEdge edge, List<MeshEdge> edgesOnIt)
        {
            Edge = edge;
            EdgesOnIt = edgesOnIt;
        }
    }
}
