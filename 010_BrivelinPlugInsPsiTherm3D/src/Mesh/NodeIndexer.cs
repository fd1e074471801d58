using Brivelin.PrilaZo.Collections;
using Brivelin.CyMath;

using Brivelin.PlugIns.PsiTherm3D.FeLib;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// Gives the mesh nodes their indexes while the macro elements are made, one z layer a grid
    /// line of z: a node on a layer is found by x and y, one between layers by its place. The
    /// node store is FeLib's CreateNodesPerZ.
    /// </summary>
    internal class NodeIndexer
    {
        private readonly CreateNodesPerZ nodes;

        public NodeIndexer(GridLine[] zLines)
        {
            double[] zPlanes = new double[zLines.Length];
            for (int i = 0; i < zLines.Length; i++)
                zPlanes[i] = zLines[i].Value;
            nodes = new CreateNodesPerZ(zPlanes);
        }

        /// <summary>The node at x, y on z layer 'layer'.</summary>
        public IndexResult UpdateIndexVector(int layer, double x, double y, MeshSuperElement se)
        {
            return new IndexResult(nodes.createLrfs(layer, x, y, se));
        }

        /// <summary>The node at the point, looked for from z layer 'layer'.</summary>
        public IndexResult UpdateIndexVector(int layer, Vector3 point, MeshSuperElement se)
        {
            return new IndexResult(nodes.makeSubLevel2(layer, point, se));
        }

        /// <summary>Appends the nodes in the order of their indexes.</summary>
        public void CopyNodesTo(BaseList<MeshNode> coords)
        {
            nodes.createNodeList(coords);
        }

        internal class IndexResult
        {
            private readonly CreateNodesPerZ.SubLevel2 node;

            internal IndexResult(CreateNodesPerZ.SubLevel2 node)
            {
                this.node = node;
            }

            public int indexValue
            {
                get { return node.m_index; }
            }

            public Vector3 position
            {
                get { return node.Coord; }
            }

            public int connectionCount
            {
                get { return node.m_ncons; }
                set { node.m_ncons = value; }
            }
        }
    }
}
