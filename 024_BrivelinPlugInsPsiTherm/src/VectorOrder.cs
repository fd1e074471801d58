using System;
using Brivelin.CyMath;

namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>
    /// Orders 2D points along x, then y, treating differences below Tolerance as equal.
    /// </summary>
    internal class VectorOrder
    {
        private const double Tolerance = 1e-05;

        /// <summary>
        /// vertauscht zwei Vektoren
        /// </summary>
        public static void Swap(ref Vector2 first, ref Vector2 second)
        {
            Vector2 temp = first;
            first = second;
            second = temp;
        }

        /// <summary>
        /// ordnet zwei Vektoren aufsteigend nach x, bei gleichem x nach y.
        /// liefert true, wenn getauscht wurde
        /// </summary>
        public static bool SortAscending(ref Vector2 first, ref Vector2 second)
        {
            double deltaX = second.x - first.x;

            // Nearly equal x falls back to y; without the tolerance, rounding noise in x would
            // decide the order.
            if (Math.Abs(deltaX) < Tolerance)
            {
                // Swaps only when second.y is lower by more than Tolerance; equal points within
                // tolerance are left as they are and false is returned.
                if (second.y - first.y < -Tolerance)
                {
                    Swap(ref first, ref second);
                    return true;
                }
            }
            else if (deltaX < -Tolerance)
            {
                Swap(ref first, ref second);
                return true;
            }

            return false;
        }
    }
}
