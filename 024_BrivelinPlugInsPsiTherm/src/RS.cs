// stand-in: the resource-key table the detail's tools read texts through, in no file; decodes nothing.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in key table: a lookup gives the key back.</summary>
    internal static class RS
    {
        internal static string F(string key)
        {
            return key;
        }
    }
}
