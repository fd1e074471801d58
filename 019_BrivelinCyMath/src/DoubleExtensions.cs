namespace Brivelin.CyMath
{
    /// <summary>
    /// The zero test of Util as a method of a double, as 013's callers write it.
    /// </summary>
    public static class DoubleExtensions
    {
        public static bool NearZero(this double value)
        {
            return Util.NearZero(value);
        }
    }
}
