// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.PrilaZo.Globalization
{
	/// <summary>
	/// Stand-in for the hidden-string table: a lookup returns the id as text ("#123").
	/// </summary>
	internal static class NS
	{
		public static string L(int id)
		{
			return "#" + id;
		}
	}
}
