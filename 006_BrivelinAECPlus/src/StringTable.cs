// stand-in: the hidden-string table (the part's table A.SL under the name its roof timber files use); decodes nothing.
namespace Brivelin.AECPlus
{
    /// <summary>
    /// The hidden-string table of this part: Get returns the offset as text ("#123").
    /// </summary>
    internal class StringTable
    {
        internal static string Get(int offset)
        {
            return A.SL.L(offset);
        }
    }
}
