// stand-in: a hidden-string table of the grid solver; decodes nothing.
namespace A
{
    /// <summary>
    /// Stand-in for the hidden-string table the grid solver reads. No text is decoded: a lookup
    /// gives the id back as text ("#123").
    /// </summary>
    internal static class ProgID
    {
        internal static string L(int id)
        {
            return "#" + id.ToString();
        }
    }
}
