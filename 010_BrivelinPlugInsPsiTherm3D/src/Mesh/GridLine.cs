using System.Collections.Generic;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// One line of the mesh grid on one axis: its coordinate and whether the elements beside it
    /// are of the fine (dense) size. DenseFlags holds one flag a solid point on the line: true
    /// for a point of a large solid (coarse elements allowed).
    /// </summary>
    public class GridLine
    {
        public double Value;
        public List<bool> DenseFlags = new List<bool>();
        public bool IsDense = true;

        public GridLine(double value)
        {
            Value = value;
        }
    }
}
