// stand-in: the hidden-string table; decodes nothing.
namespace NineRays.Translator
{
	internal static class TXT
	{
		/// <summary>Gives the id as text ("#123").</summary>
		internal static string __(int id)
		{
			return "#" + id;
		}
	}
}
