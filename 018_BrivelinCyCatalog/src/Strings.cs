// stand-in: the resource-key name table; each member holds its own name.
namespace Brivelin.CyCatalog
{
    /// <summary>
    /// stand-in: resource keys and log texts of the chunk pages; the table is in no file, so each
    /// member holds its own name.
    /// </summary>
    internal static class Strings
    {
        internal const string CatalogSymbols = "CatalogSymbols";
        internal const string InvalidData = "InvalidData";
        internal const string IOFailed = "IOFailed";
    }
}
