// stand-in: the hidden-string table; decodes nothing.
namespace C3D
{
    /// <summary>
    /// Stand-in for the part's second hidden-string table. No text is decoded: a lookup gives the
    /// id back as text ("#123").
    /// </summary>
    internal static class CS
    {
        internal static string CH(int id)
        {
            return "#" + id.ToString();
        }
    }
}
