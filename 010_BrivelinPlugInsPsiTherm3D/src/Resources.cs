// stand-in: the string-table loader of another version (its tables are hidden); a text gives its id as text.
namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Stand-in for the string-table loader: LoadString gives the id as text ("#id").
    /// </summary>
    internal static class Resources
    {
        internal static string LoadString(string table, int id)
        {
            return "#" + id;
        }
    }
}
