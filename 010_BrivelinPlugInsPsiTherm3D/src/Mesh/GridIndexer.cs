using System;
using System.Collections.Generic;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// The mesh grid: the lines on the x, y and z axis through the points of the solids' faces,
    /// sorted, with the division lines that keep every step within the element size.
    /// </summary>
    public class GridIndexer
    {
        private List<GridLine> xLines = new List<GridLine>();
        private List<GridLine> yLines = new List<GridLine>();
        private List<GridLine> zLines = new List<GridLine>();

        public GridLine[] XLines { get { return xLines.ToArray(); } }
        public GridLine[] YLines { get { return yLines.ToArray(); } }
        public GridLine[] ZLines { get { return zLines.ToArray(); } }

        public void Clear()
        {
            xLines.Clear();
            yLines.Clear();
            zLines.Clear();
        }

        public GridLine AddX(double value) { return Add(xLines, value); }
        public GridLine AddY(double value) { return Add(yLines, value); }
        public GridLine AddZ(double value) { return Add(zLines, value); }

        /// <summary>
        /// The line at the value (within the mesh generator's same-place tolerance), added when
        /// there is none.
        /// </summary>
        private static GridLine Add(List<GridLine> lines, double value)
        {
            foreach (GridLine line in lines)
            {
                if (Math.Abs(line.Value - value) < MeshGenerator3D.MESH3D_TEST_SAME_COORD)
                    return line;
            }
            GridLine newLine = new GridLine(value);
            lines.Add(newLine);
            return newLine;
        }

        public void Sort()
        {
            Comparison<GridLine> byValue = delegate(GridLine a, GridLine b) { return a.Value.CompareTo(b.Value); };
            xLines.Sort(byValue);
            yLines.Sort(byValue);
            zLines.Sort(byValue);
        }

        /// <summary>
        /// A line is dense unless all the solid points on it belong to large solids.
        /// </summary>
        public void ResetFlags()
        {
            foreach (List<GridLine> lines in new List<GridLine>[] { xLines, yLines, zLines })
            {
                foreach (GridLine line in lines)
                    line.IsDense = line.DenseFlags.Count == 0 || line.DenseFlags.Contains(false);
            }
        }

        /// <summary>
        /// Divides each step between two sorted lines into equal steps no longer than the element
        /// size: the outermost steps of an axis (at the border of the detail) by the border size,
        /// the others by the inner size; a step between two coarse lines stays whole.
        /// </summary>
        public void CalculateDivisions(double maxFineness, double maxBorderFineness)
        {
            Divide(xLines, maxFineness, maxBorderFineness);
            Divide(yLines, maxFineness, maxBorderFineness);
            Divide(zLines, maxFineness, maxBorderFineness);
        }

        private static void Divide(List<GridLine> lines, double maxFineness, double maxBorderFineness)
        {
            List<GridLine> result = new List<GridLine>();
            for (int i = 0; i < lines.Count; i++)
            {
                result.Add(lines[i]);
                if (i == lines.Count - 1)
                    break;
                GridLine a = lines[i];
                GridLine b = lines[i + 1];
                if (!a.IsDense && !b.IsDense)
                    continue;
                double size = (i == 0 || i == lines.Count - 2) ? maxBorderFineness : maxFineness;
                double length = b.Value - a.Value;
                int steps = (int)Math.Ceiling(length / size - MeshGenerator3D.MESH3D_EPS);
                for (int k = 1; k < steps; k++)
                    result.Add(new GridLine(a.Value + length * k / steps));
            }
            lines.Clear();
            lines.AddRange(result);
        }
    }
}
