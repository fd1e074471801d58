/*
 * Supplies plain double arithmetic to GenericInterpolator through
 * IInterpolationCalculator<double>; the struct has no fields, so any instance behaves the same.
 */
using System;

namespace Brivelin.CyMath.Interpolation
{
    /// <summary>
    /// Stateless struct, so the single shared static instance is enough.
    /// </summary>
    public struct DoubleCalculator : IInterpolationCalculator<double>
    {
        public double Add(double a, double b)
        {
            return a + b;
        }

        public double Subtract(double a, double b)
        {
            return a - b;
        }

        public double Scale(double a, double b)
        {
            return a * b;
        }

        /// <summary>
        /// Order does not matter, so IntervalSize(5, 2) and IntervalSize(2, 5) both give 3.
        /// </summary>
        public double IntervalSize(double a, double b)
        {
            return Math.Abs(b - a);
        }

        /// <summary>
        /// Uses Util.NearEqual instead of exact == comparison.
        /// </summary>
        public bool Equals(double a, double b)
        {
            return Util.NearEqual(a, b);
        }
    }
}
