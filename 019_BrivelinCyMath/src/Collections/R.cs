namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// stand-in: the list's resource strings (parameter names and messages); each returns its key
    /// as text.
    /// </summary>
    internal static class R
    {
        public const string Capacity = "Capacity";
        public const string List = "List";
        public const string Array = "Array";
        public const string Value = "Value";
        public const string index = "index";
        public const string count = "count";
        public const string Index = "Index";
        public const string Rank1 = "Rank1";
        public const string IndexLess = "IndexLess";
        public const string NotFit = "NotFit";
    }
}
