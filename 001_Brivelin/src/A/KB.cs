// stand-in: the hidden-string table; decodes nothing.
namespace A
{
    /// <summary>
    /// stand-in: the hidden-string table; decodes nothing.
    /// </summary>
    internal static class KB
    {
        /// <summary>
        /// Returns the id as text ("#123").
        /// </summary>
        internal static string L(int id)
        {
            return "#" + id;
        }
    }
}
