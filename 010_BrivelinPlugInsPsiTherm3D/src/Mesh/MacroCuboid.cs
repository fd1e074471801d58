using System.Collections.Generic;

using Brivelin.PlugIns.PsiTherm3D.Elements3D;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// A brick of the mesh grid (nodes 0-3 the lower ring, 4-7 the upper one, node i+4 above node
    /// i). Where grid nodes fall together some indexes repeat; such a brick is cut into
    /// tetrahedra, a whole one becomes an eight-node prism. The six tetrahedra share the diagonal
    /// 0-6, so the cuts of neighbouring bricks meet on their common faces.
    /// </summary>
    public class MacroCuboid : MacroBaseEle
    {
        private static readonly int[,] Tetras = new int[,]
        {
            { 0, 1, 2, 6 }, { 0, 2, 3, 6 }, { 0, 3, 7, 6 },
            { 0, 7, 4, 6 }, { 0, 4, 5, 6 }, { 0, 5, 1, 6 }
        };

        public MacroCuboid(ISuperElement3D parent)
            : base(parent)
        {
            nodes = new int[8];
        }

        public MacroCuboid(ISuperElement3D parent, int n0, int n1, int n2, int n3, int n4, int n5, int n6, int n7)
            : base(parent)
        {
            nodes = new int[] { n0, n1, n2, n3, n4, n5, n6, n7 };
        }

        private bool HasRepeatedNodes()
        {
            for (int i = 0; i < nodes.Length; i++)
                for (int j = i + 1; j < nodes.Length; j++)
                    if (nodes[i] == nodes[j])
                        return true;
            return false;
        }

        /// <summary>
        /// Adds the brick's tetrahedra to cutUpList; those with a repeated node have no volume and
        /// are left out.
        /// </summary>
        public void CutUpToTetraederFromCuboid(ISuperElement3D parent, List<MacroBaseEle> cutUpList)
        {
            for (int t = 0; t < Tetras.GetLength(0); t++)
            {
                int a = nodes[Tetras[t, 0]], b = nodes[Tetras[t, 1]], c = nodes[Tetras[t, 2]], d = nodes[Tetras[t, 3]];
                if (a == b || a == c || a == d || b == c || b == d || c == d)
                    continue;
                MacroTetraeder tetra = new MacroTetraeder(parent, a, b, c, d, true);
                tetra.matID = matID;
                cutUpList.Add(tetra);
            }
        }

        public override void CutUpToTetraeder(MeshSuperElement meshEle, List<MacroBaseEle> cutUpList)
        {
            CutUpToTetraederFromCuboid(parent, cutUpList);
        }

        public override void CutUpToFEM(MeshSuperElement meshEle, List<MacroBaseEle> cutUpList, ref int cntTetraeder, ref int cntPrism8)
        {
            if (!HasRepeatedNodes())
            {
                MacroPrism8 prism = new MacroPrism8(parent, nodes);
                prism.matID = matID;
                cutUpList.Add(prism);
                cntPrism8++;
                return;
            }
            int before = cutUpList.Count;
            CutUpToTetraederFromCuboid(parent, cutUpList);
            cntTetraeder += cutUpList.Count - before;
        }
    }
}
