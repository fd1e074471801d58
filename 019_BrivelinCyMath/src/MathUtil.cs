/*
 * Names pi and its half (pi/2) as compile-time double constants.
 */
using System;

namespace Brivelin.CyMath
{
    /// <summary>
    /// Angle constants.
    /// </summary>
    public static class MathUtil
    {
        public const double PI = Math.PI;
        public const double HALFPI = Math.PI / 2.0;
    }
}
