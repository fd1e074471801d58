/*
 * Hashes a string to 32 bits: starting from a fixed seed, each character is XORed in and then
 * multiplied, with overflow wrapping. Null yields 0 and an empty string yields the seed.
 */
namespace A
{
  using System.Resources;

  internal sealed class StringHash
  {
    internal static uint Compute(
      string value
      )
    {
      uint output = default(uint);

      if (value != null)
      {
        output = (uint)2166136261;

        for (int index = 0; index < value.Length; index++)
        {
          output = (((uint)value[index]) ^ output) * 16777619;
        }
      }

      return output;
    }
  }
}
