// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.AECPlus
{
    /// <summary>
    /// The hidden-string table of this part: Get returns the offset as text ("#123").
    /// </summary>
    internal class StringTable
    {
        internal static string Get(int offset)
        {
            return "#" + offset;
        }
    }
}
