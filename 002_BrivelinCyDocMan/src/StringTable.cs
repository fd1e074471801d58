// stand-in: the hidden-string table of 002; decodes nothing.
namespace Brivelin.CyDocMan
{
    /// <summary>
    /// stand-in: the hidden-string table; decodes nothing.
    /// </summary>
    internal static class StringTable
    {
        /// <summary>
        /// Returns the id as text ("#123").
        /// </summary>
        internal static string Get(int id)
        {
            return "#" + id;
        }
    }
}
