// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in: the hidden-string table; decodes nothing.
	/// </summary>
	public static class CyStrTab
	{
		/// <summary>
		/// Returns the id as text ("#133").
		/// </summary>
		public static string L(string id)
		{
			return "#" + id;
		}
	}
}
