// stand-in: the decryptor of the hidden-string blob; decodes nothing.
namespace A
{
    using System.IO;

    /// <summary>
    /// stand-in: reads no hidden-string blob; returns no data, so ResourceStrings gives the offset
    /// back as text.
    /// </summary>
    internal static class FL
    {
        internal static byte[] L(long seed, Stream stream)
        {
            return null;
        }
    }
}
