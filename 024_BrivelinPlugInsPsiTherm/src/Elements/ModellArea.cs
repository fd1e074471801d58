using Brivelin.CyMath;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    /// <summary>
    /// The isotherm label's side helper (in no file; written from its callers, the labels of
    /// PsiIsoElement and PsiHeatFlow): a label reads across its line from left to right.
    /// </summary>
    internal static class ModellArea
    {
        /// <summary>
        /// When the second point lies left of the first (or straight below it), it is mirrored at
        /// the first, so a label along the direction is not upside down. Returns whether it was.
        /// </summary>
        internal static bool IsPoint2Left(ref Vector2 p, ref Vector2 p2)
        {
            Vector2 dir = p2 - p;
            if (dir.x > 1e-9 || (System.Math.Abs(dir.x) <= 1e-9 && dir.y >= 0.0))
            {
                return false;
            }
            p2 = p - dir;
            return true;
        }
    }
}
