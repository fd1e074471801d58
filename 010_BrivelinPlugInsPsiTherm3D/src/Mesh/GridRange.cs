using System;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// The part of the mesh grid a solid covers: the lowest and highest grid line its points touch
    /// on each axis; Update gives their indexes in the indexer's sorted lines.
    /// </summary>
    public class GridRange
    {
        private readonly GridIndexer indexer;
        private GridLine xMin, xMax, yMin, yMax, zMin, zMax;

        public int XStart, XEnd, YStart, YEnd, ZStart, ZEnd;

        public GridRange(GridIndexer indexer)
        {
            this.indexer = indexer;
        }

        public void AddX(GridLine line) { Extend(ref xMin, ref xMax, line); }
        public void AddY(GridLine line) { Extend(ref yMin, ref yMax, line); }
        public void AddZ(GridLine line) { Extend(ref zMin, ref zMax, line); }

        private static void Extend(ref GridLine min, ref GridLine max, GridLine line)
        {
            if (min == null || line.Value < min.Value)
                min = line;
            if (max == null || line.Value > max.Value)
                max = line;
        }

        public void Update()
        {
            GridLine[] x = indexer.XLines, y = indexer.YLines, z = indexer.ZLines;
            XStart = Array.IndexOf(x, xMin); XEnd = Array.IndexOf(x, xMax);
            YStart = Array.IndexOf(y, yMin); YEnd = Array.IndexOf(y, yMax);
            ZStart = Array.IndexOf(z, zMin); ZEnd = Array.IndexOf(z, zMax);
        }
    }
}
