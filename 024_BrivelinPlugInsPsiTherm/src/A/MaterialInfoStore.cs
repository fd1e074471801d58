using System.Collections.Generic;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace A
{
    /// <summary>
    /// One material zone of the detail for the grid solver: its properties, its polygons OP, the
    /// grid lines of its points (GC) and the grid cells it fills.
    /// </summary>
    internal class MaterialInfoStore
    {
        public SuperElementBaseProperties MaterialInfo;
        public List<Poly2Ex> OP = new List<Poly2Ex>();
        public PartialGrid GC;
        public List<CellPair> CellList = new List<CellPair>();

        public MaterialInfoStore(SuperElementBaseProperties materialInfo, Poly2ExList polygons)
        {
            MaterialInfo = materialInfo;
            foreach (Poly2Ex polygon in polygons)
            {
                OP.Add(polygon);
            }
        }

        /// <summary>
        /// Takes each cell of the zone's part of the grid whose centre lies inside the zone (inside
        /// an odd number of its contours, so holes stay out), numbered in the full grid.
        /// </summary>
        public void FindCells()
        {
            CellList.Clear();
            double[] xs = GC.GetPlaneValues('X', GC.IndexStartHorizontal, GC.IndexEndHorizontal);
            double[] ys = GC.GetPlaneValues('Y', GC.IndexStartVertical, GC.IndexEndVertical);
            for (int i = 0; i + 1 < xs.Length; i++)
            {
                for (int j = 0; j + 1 < ys.Length; j++)
                {
                    Vector2 centre = new Vector2((xs[i] + xs[i + 1]) / 2, (ys[j] + ys[j + 1]) / 2);
                    if (IsInside(centre))
                    {
                        CellList.Add(new CellPair(GC.IndexHorizontalStart + i, GC.IndexVerticalStart + j));
                    }
                }
            }
        }

        private bool IsInside(Vector2 point)
        {
            foreach (Poly2Ex poly in OP)
            {
                int count = 0;
                foreach (Poly2 contour in poly.Contours)
                {
                    if (contour.IsPointInside(point))
                    {
                        count++;
                    }
                }
                if (count % 2 == 1)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
