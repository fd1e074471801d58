// stand-in: the hidden-string table; decodes nothing.
namespace A
{
    /// <summary>
    /// Stand-in for the part's hidden-string table. No text is decoded: a lookup gives the id back
    /// as text ("#123").
    /// </summary>
    internal static class TF
    {
        internal static string L(int id)
        {
            return "#" + id.ToString();
        }
    }
}
