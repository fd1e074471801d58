// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Lookup of the hidden strings. A lookup gives its id as text ("#123").
	/// </summary>
	internal sealed class StringDecoder
	{
		private StringDecoder()
		{
		}

		internal static string Get(int id)
		{
			return "#" + id;
		}
	}
}
