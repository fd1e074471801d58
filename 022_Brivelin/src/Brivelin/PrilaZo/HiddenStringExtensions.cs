// stand-in: the hidden-string table (id.L()); decodes nothing.
namespace Brivelin.PrilaZo
{
	/// <summary>
	/// Stand-in for the hidden-string lookup written as id.L(): returns the id as text ("#123").
	/// </summary>
	internal static class HiddenStringExtensions
	{
		public static string L(this int id)
		{
			return "#" + id;
		}
	}
}
