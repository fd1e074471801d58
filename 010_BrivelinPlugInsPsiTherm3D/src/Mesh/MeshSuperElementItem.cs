using Brivelin.CyMath;
using Brivelin.CySolid;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// One cell of the mesh grid inside a super element's solid: a whole brick (SubTetraeder null),
    /// or, where the solid's faces cut the cell, the part of the solid within it (SubTetraeder,
    /// sealed into tetrahedra by the mesh generator). FEMMacroSolid is the cell's solid for the
    /// macro element view.
    /// </summary>
    public class MeshSuperElementItem
    {
        private readonly MeshSuperElement owner;
        private readonly int ix, iy, iz;

        public Solid SubTetraeder;
        public Solid FEMMacroSolid;

        public MeshSuperElementItem(MeshSuperElement owner, int ix, int iy, int iz)
        {
            this.owner = owner;
            this.ix = ix;
            this.iy = iy;
            this.iz = iz;
        }

        /// <summary>
        /// The lower and upper corner of the cell; globalLastTriaIndex becomes its z layer (the
        /// grid line of z at its bottom).
        /// </summary>
        public void GetBrickCorners(Vector3 inner0, Vector3 inner1, ref int globalLastIndex, ref int globalLastTetraederIndex, ref int globalLastTriaIndex)
        {
            GridLine[] x = owner.Generator.RefIndexer.XLines;
            GridLine[] y = owner.Generator.RefIndexer.YLines;
            GridLine[] z = owner.Generator.RefIndexer.ZLines;
            inner0.x = x[ix].Value; inner0.y = y[iy].Value; inner0.z = z[iz].Value;
            inner1.x = x[ix + 1].Value; inner1.y = y[iy + 1].Value; inner1.z = z[iz + 1].Value;
            globalLastTriaIndex = iz;
        }

        /// <summary>
        /// The z layer the cell starts from; nodes of its part are looked for from there.
        /// </summary>
        public int GetLowestIndexInvolved()
        {
            return iz;
        }
    }
}
