/*
 * Computes the 32-bit FNV-1a hash of a string one UTF-16 character at a time, and returns 0 for
 * null.
 */
namespace Brivelin.AECPlus.Hashing
{
    internal sealed class StringHash
    {
        internal static uint Compute(string text)
        {
            var num = 0U;
            if (text != null)
            {
                num = 2166136261U;
                var i = 0;
                while (i < text.Length)
                {
                    // XOR comes before the multiply, as FNV-1a requires, and the product wraps
                    // modulo 2^32.
                    num = (text[i] ^ num) * 16777619U;
                    i++;
                }
            }

            return num;
        }
    }

    internal enum HashKind
    {
        First,
        Second,
        Third
    }
}
