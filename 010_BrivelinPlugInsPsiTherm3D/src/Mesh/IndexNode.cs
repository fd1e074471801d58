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

        public IndexNode(int globalIndex, int lowestIndex)
        {
            GlobalIndex = globalIndex;
            LowestIndex = lowestIndex;
        }
    }
}
