// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.CyLang
{
	/// <summary>
	/// Stand-in for the hidden-string table: Get returns the id as text ("#123").
	/// </summary>
	internal static class PhrasebookCore
	{
		public static string Get(int id)
		{
			return "#" + id;
		}
	}
}
