namespace Brivelin.CyMath
{
    /// <summary>
    /// The zero and equality tests of Util as methods of a double, as 013's callers write it.
    /// </summary>
    public static class DoubleExtensions
    {
        public static bool NearZero(this double value)
        {
            return Util.NearZero(value);
        }

        public static bool NearEqual(this double value, double other)
        {
            return Util.NearEqual(value, other);
        }
    }
}
