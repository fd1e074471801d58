// stand-in: the protocol texts table, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name.</summary>
    internal static class SpecialString
    {
        internal const string MessageColon = "MessageColon";
    }
}
