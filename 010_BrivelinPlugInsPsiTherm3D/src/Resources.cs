// stand-in: the resource class of another version (its string tables are hidden): a text by id gives the id as text, a named text its own name.
namespace Brivelin.PlugIns.PsiTherm3D
{
    /// <summary>
    /// Stand-in for the resource class: LoadString gives the id as text ("#id"); each named text
    /// gives its own name.
    /// </summary>
    internal static class Resources
    {
        internal static string Destination { get { return "Destination"; } }
        internal static string ExpectedBaseTypeArgumentOfType { get { return "ExpectedBaseTypeArgumentOfType"; } }

        internal static string LoadString(string table, int id)
        {
            return "#" + id;
        }
    }
}
