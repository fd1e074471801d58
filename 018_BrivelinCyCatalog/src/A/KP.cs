// stand-in: the missing decoder of the embedded string-table blob; it decodes nothing.
using System.IO;

namespace A
{
    /// <summary>
    /// stand-in: the decoder of StringTable's embedded blob is in no file; it returns no data.
    /// </summary>
    internal static class KP
    {
        internal static byte[] L(long seed, Stream stream)
        {
            return null;
        }
    }
}
