// stand-in: the hidden-string table; decodes nothing.
namespace A
{
    /// <summary>
    /// stand-in: the hidden-string table of this part; L returns the id as text ("#123").
    /// </summary>
    internal static class KQ
    {
        internal static string L(int id)
        {
            return "#" + id;
        }
    }
}
