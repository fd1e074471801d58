/*
 * Orders two 2D points by x, then by y, treating coordinate differences under 1E-05 as equal.
 */
using System;


using Brivelin.CyMath;

namespace A
{
    class Vector2Sorter
    {
        public Vector2Sorter()
        {
        }

        public static void Swap(ref Vector2 first, ref Vector2 second)
        {
            Vector2 temp = first;
            first = second;
            second = temp;
        }

        /// <summary>
        /// Swaps the pair when the second point is smaller and returns true. For (1, 5) and
        /// (1.000001, 2), x counts as equal and y falls by 3, so they swap.
        /// </summary>
        public static bool SortPair(ref Vector2 first, ref Vector2 second)
        {
            double dx = second.x - first.x;
            if (Math.Abs(dx) < 1E-05)
            {
                if (second.y - first.y < -1E-05)
                {
                    Vector2Sorter.Swap(ref first, ref second);
                    return true;
                }
            }
            else if (dx < -1E-05)
            {
                Vector2Sorter.Swap(ref first, ref second);
                return true;
            }
            return false;
        }
    }
}
