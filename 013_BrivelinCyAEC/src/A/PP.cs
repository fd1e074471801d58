// stand-in: the hidden-string table; decodes nothing.
namespace A
{
    /// <summary>
    /// stand-in: the hidden-string table; decodes nothing.
    /// </summary>
    internal static class PP
    {
        /// <summary>
        /// Returns the id as text ("#123").
        /// </summary>
        internal static string L(int id)
        {
            return "#" + id;
        }

        /// <summary>
        /// stand-in: the resource strings; a lookup gives the key's name.
        /// </summary>
        internal static class P
        {
            internal static string _1_cursor_object_could_not_be_set_ { get { return "_1_cursor_object_could_not_be_set_"; } }
        }
    }
}
