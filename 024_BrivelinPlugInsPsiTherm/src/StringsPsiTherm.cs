// stand-in: the part's string table, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name.</summary>
    internal static class StringsPsiTherm
    {
        internal const string S12672 = "S12672";
        internal const string S26066 = "S26066";
        internal const string S29693 = "S29693";
        internal const string S74779 = "S74779";
        internal const string StrFxValue = "StrFxValue";
    }
}
