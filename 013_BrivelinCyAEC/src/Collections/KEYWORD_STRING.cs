// stand-in: the collections' message keys; each member holds its own name.
namespace Brivelin.CyAEC.Collections
{
    /// <summary>
    /// stand-in: the collections' message keys; the table is in no file, so each member holds its own name.
    /// </summary>
    internal static class KEYWORD_STRING
    {
        public const string ARRAY = "ARRAY";
        public const string ARRAYINDEX = "ARRAYINDEX";
        public const string CANNOT_ADD_DUPLICATE_ELEMENT_IN_UNIQUE_COLLECTION = "CANNOT_ADD_DUPLICATE_ELEMENT_IN_UNIQUE_COLLECTION";
        public const string CAPACITY = "CAPACITY";
        public const string INVALID_IF_INCLUDED = "INVALID_IF_INCLUDED";
        public const string MUST_BE_NONNEGATIVE_VALUE = "MUST_BE_NONNEGATIVE_VALUE";
        public const string THE_UNIQUE_REQUIRE_IS_VIOLATED = "THE_UNIQUE_REQUIRE_IS_VIOLATED";
    }
}
