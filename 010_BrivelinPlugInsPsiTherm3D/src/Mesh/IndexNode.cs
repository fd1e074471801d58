namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// The index of a mesh node in the mesh's node list, and the lowest index of the nodes merged
    /// into it (-1 once the node itself was merged into another).
    /// </summary>
    public class IndexNode
    {
        public int GlobalIndex;
        public int LowestIndex;
        /// <summary>
        /// Indexes of neighbouring nodes. No mesh step fills it; its only reader,
        /// MeshGenerator3D.removeNodeFromMacroStructure, is called by none.
        /// </summary>
        public readonly System.Collections.Generic.List<int> NeighbourIndexes = new System.Collections.Generic.List<int>();

        public IndexNode(int globalIndex, int lowestIndex)
        {
            GlobalIndex = globalIndex;
            LowestIndex = lowestIndex;
        }
    }
}
