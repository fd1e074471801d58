using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    public partial class PsiDetailElement
    {
        /// <summary>
        /// The condition of a boundary line as both solvers read it: a surface resistance of
        /// (nearly) zero fixes the temperature (kind 1, value1 the temperature); else convection
        /// (kind 3, value1 the conductance 1/Rs, value2 the air temperature). The data set names
        /// which values (psi or f) are meant; calcType picks nothing more.
        /// </summary>
        private void CalculateSurfaceResistance(ePsiThermTypeOfCalculation calcType, double rs, double temperature, ref int type, ref double value1, ref double value2)
        {
            if (Math.Abs(rs) < 1e-08)
            {
                type = 1;
                value1 = temperature;
                value2 = 0.0;
            }
            else
            {
                type = 3;
                value1 = 1.0 / rs;
                value2 = temperature;
            }
        }

        /// <summary>
        /// Moves a boundary point by distance off the material, into the cells around the detail:
        /// along the mean of the eight compass directions that lead outside the outer contour.
        /// Null when every direction stays inside (or there is no contour).
        /// </summary>
        private Vector2 CalculateShiftedPoint(Vector2 point, double distance)
        {
            if (this.boundContur == null)
            {
                return null;
            }
            Vector2 sum = new Vector2(0.0, 0.0);
            for (int i = 0; i < 8; i++)
            {
                Vector2 dir = new Vector2(Math.Cos(i * Math.PI / 4), Math.Sin(i * Math.PI / 4));
                if (!this.IsInsideBoundContur(new Vector2(point.x + dir.x * distance, point.y + dir.y * distance)))
                {
                    sum = sum + dir;
                }
            }
            if (sum.Length < 1e-09)
            {
                return null;
            }
            return new Vector2(point.x + sum.x / sum.Length * distance, point.y + sum.y / sum.Length * distance);
        }

        private bool IsInsideBoundContur(Vector2 point)
        {
            foreach (Poly2Ex polygon in this.boundContur)
            {
                int count = 0;
                foreach (Poly2 contour in polygon.Contours)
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

        /// <summary>The U-value sections on the detail's foil (the same list the FEM input reads).</summary>
        internal BaseObjectCollList GetUValSectionElements()
        {
            BaseObjectCollList areas = new BaseObjectCollList();
            BaseObjectCollList bounds = new BaseObjectCollList();
            BaseObjectCollList sections = new BaseObjectCollList();
            SplitObjectsWithUValues(this.Foil.BaseObjectList, areas, bounds, sections);
            return sections;
        }
    }
}
