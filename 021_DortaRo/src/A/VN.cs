// stand-in: the hidden-string table of the element library; decodes nothing.
namespace A
{
    /// <summary>
    /// stand-in: each lookup gives its id back as text ("#id").
    /// </summary>
    internal static class VN
    {
        internal static string L(int id)
        {
            return "#" + id;
        }
    }
}
