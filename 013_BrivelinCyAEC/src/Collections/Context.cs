// stand-in: the hidden-string table of the collections; decodes nothing.
namespace Brivelin.CyAEC.Collections
{
    /// <summary>
    /// stand-in: the hidden-string table; the lookup returns the id as text ("#123").
    /// </summary>
    internal static class Context
    {
        internal static string kvma(int id)
        {
            return "#" + id;
        }
    }
}
