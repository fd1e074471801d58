// stand-in: the hidden-string table of the roof and timber library; decodes nothing.
namespace A
{
    /// <summary>
    /// stand-in: each lookup gives its id back as text ("#id"), a lookup by key the key.
    /// </summary>
    internal static class SL
    {
        internal static string L(int id)
        {
            return "#" + id;
        }

        internal static string L(string key)
        {
            return key;
        }
    }
}
