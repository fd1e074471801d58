// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.CyCore
{
    /// <summary>
    /// stand-in: the hidden-string table the resource helper reads its names from; L returns the
    /// id as text ("#123").
    /// </summary>
    internal static class L1cr
    {
        internal static string L(int id)
        {
            return "#" + id;
        }

        /// <summary>For ids whose stand-in is a name: returns the name as text.</summary>
        internal static string L(string id)
        {
            return id;
        }
    }
}
