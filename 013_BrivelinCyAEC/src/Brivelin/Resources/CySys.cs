// stand-in: a resource-key name table; each member holds its own name.
namespace Brivelin.Resources
{
    /// <summary>
    /// stand-in: the collections' message keys; the table is in no file, so each member holds its
    /// own name.
    /// </summary>
    internal static class CySys
    {
        public const string CANNOT_MODIFY_COLLECTION = "CANNOT_MODIFY_COLLECTION";
    }
}
