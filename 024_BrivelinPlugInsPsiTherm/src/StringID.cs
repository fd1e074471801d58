// stand-in: the resource key table the detail's elements name, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name (the resource key it is looked up by).</summary>
    internal static class StringID
    {
        internal const string D_PROPERTERIES_COPY_S001 = "D_PROPERTERIES_COPY_S001";
        internal const string D_PROPERTERIES_COPY_S002 = "D_PROPERTERIES_COPY_S002";
        internal const string PSITHERM_DETAIL_ELEMENT = "PSITHERM_DETAIL_ELEMENT";
    }
}
