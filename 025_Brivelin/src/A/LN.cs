// stand-in: the hidden-string table; decodes nothing.
using System.Resources;

namespace A
{
	internal static class LN
	{
		/// <summary>Gives the id as text ("#123").</summary>
		internal static string L(int id)
		{
			return "#" + id;
		}

		/// <summary>Gives the key as text; the resources are not read.</summary>
		internal static string GetTextFrom(ResourceManager resources, string key)
		{
			return key;
		}
	}
}
