// stand-in: the resource-key name table; each member holds its own name.
namespace Brivelin.CyCatalog
{
    /// <summary>
    /// stand-in: resource keys and property names of the catalog dialogs; the table is in no file,
    /// so each member holds its own name.
    /// </summary>
    internal static class R
    {
        internal static class AttrListCatalog
        {
            internal const string Company = "Company";
            internal const string Bounds = "Bounds";
        }

        internal static class CoPyrights
        {
            internal const string CompanyLink = "CompanyLink";
            internal const string CompanyLink2 = "CompanyLink2";
        }
    }
}
