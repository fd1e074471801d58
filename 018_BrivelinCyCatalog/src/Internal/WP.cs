/*
 * Internal helpers: a 32-bit string hash and a three-step Level scale.
 */
namespace Brivelin.CyCatalog.Internal
{
	#region StringHash
	internal sealed class StringHash
	{
		internal static uint ComputeHash(string text)
		{
			uint hash = 0;
			// A null string hashes to 0, while an empty string returns the offset basis unchanged.
			if (text != null)
			{
				// FNV-1a 32 bit offset basis and prime
				hash = 2166136261;
				for (int i = 0; i < text.Length; i++)
					hash = (((uint)text[i]) ^ hash) * 16777619;
			}
			return hash;
		}
	}
	#endregion

	#region Definition(Level)
	internal enum Level 
	{
		Low = 0, 
		Medium = 1, 
		High = 2, 
	}
	#endregion Definition
}
