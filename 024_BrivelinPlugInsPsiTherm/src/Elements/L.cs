// stand-in: the hidden-string table of another version the U-value section names (PsiTherm.L._s,
// which this version's PsiTherm.L methods hide); decodes nothing.
namespace Brivelin.PlugIns.PsiTherm.Elements
{
    /// <summary>Stand-in for a hidden-string table: each string gives its id as text ("#2762").</summary>
    internal static class L
    {
        internal static class _s
        {
            internal const string s2762 = "#2762";
        }
    }
}
