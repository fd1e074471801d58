using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;

namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
    /// <summary>
    /// Works on the mesh generator's grid: puts the bounds of a super element's solids on the grid,
    /// refines the grid around a point, and checks the step sizes of the grid.
    /// </summary>
    internal class Indexer
    {
        private readonly MeshGenerator3D generator;

        public Indexer(MeshGenerator3D generator)
        {
            this.generator = generator;
        }

        /// <summary>
        /// Adds grid lines at the bounds of the element's solids; they count as lines of a large
        /// solid (coarse elements allowed).
        /// </summary>
        public void Calculate(ISuperElement3D superElement)
        {
            BBox3 box = new BBox3();
            foreach (Solid solid in superElement.Solids)
                box.AddBounds(solid.FacesPolys().GetBBox());
            AddLines(box.min, true);
            AddLines(box.max, true);
            generator.RefIndexer.Sort();
        }

        /// <summary>
        /// Adds dense grid lines at the point and at the radius on both sides of it, on each axis.
        /// </summary>
        public void Refine(Vector3 center, double radius)
        {
            AddLines(center, false);
            AddLines(new Vector3(center.x - radius, center.y - radius, center.z - radius), false);
            AddLines(new Vector3(center.x + radius, center.y + radius, center.z + radius), false);
            generator.RefIndexer.Sort();
        }

        /// <summary>
        /// True when on no axis a grid step is more than maxRatio times its neighbour.
        /// </summary>
        public bool CheckIndex(double maxRatio)
        {
            GridIndexer grid = generator.RefIndexer;
            return CheckSteps(grid.XLines, maxRatio) && CheckSteps(grid.YLines, maxRatio) && CheckSteps(grid.ZLines, maxRatio);
        }

        private void AddLines(Vector3 point, bool coarse)
        {
            GridIndexer grid = generator.RefIndexer;
            grid.AddX(point.x).DenseFlags.Add(coarse);
            grid.AddY(point.y).DenseFlags.Add(coarse);
            grid.AddZ(point.z).DenseFlags.Add(coarse);
        }

        private static bool CheckSteps(GridLine[] lines, double maxRatio)
        {
            for (int i = 2; i < lines.Length; i++)
            {
                double a = lines[i - 1].Value - lines[i - 2].Value;
                double b = lines[i].Value - lines[i - 1].Value;
                if (Math.Max(a, b) > maxRatio * Math.Min(a, b))
                    return false;
            }
            return true;
        }
    }
}
