namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// Messages of the argument exceptions thrown by the typed lists.
    /// </summary>
    internal static class ExceptionMsg
    {
        public const string MustBeGreaterOrEqualThanZero = "Must be greater than or equal to zero.";
        public const string MustBeSmallerThanCount = "Must be smaller than Count.";
        public const string MustBeGreaterOrEqualToCount = "Must be greater than or equal to Count.";
    }
}
