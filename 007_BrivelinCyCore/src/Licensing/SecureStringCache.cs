// stand-in: the hidden-string table; decodes nothing.
namespace Brivelin.CyCore.Licensing
{
	/// <summary>
	/// stand-in: the licensing dialogs' hidden-string table; StringCache returns the id as text ("#82").
	/// </summary>
	internal static class SecureStringCache
	{
		internal static string StringCache(int id)
		{
			return "#" + id;
		}
	}
}
