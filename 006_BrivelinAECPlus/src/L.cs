// stand-in: the hidden-string table of the CNC machining sets (L.stL); decodes nothing.
namespace Brivelin.AECPlus
{
    /// <summary>
    /// stand-in: each lookup gives its id back as text ("#id").
    /// </summary>
    internal static class L
    {
        internal static string stL(int id)
        {
            return "#" + id;
        }

        /// <summary>
        /// The same table read as an array: each entry is its id as text.
        /// </summary>
        internal static readonly Table stl = new Table();

        internal sealed class Table
        {
            public string this[int id]
            {
                get { return "#" + id; }
            }
        }
    }
}
