// stand-in: the table of the calculation protocol's solver texts, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name.</summary>
    internal static class FEMC
    {
        internal const string YJ = "YJ";
        internal const string YL = "YL";
    }
}
