// stand-in: the hidden-string table of the 2D objects' serialization keys; decodes nothing.
namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// stand-in: the hidden-string table the 2D objects read their serialization keys from; Key
	/// returns the id as text ("#55"), the same for writing and reading.
	/// </summary>
	internal static class KeyManager
	{
		internal static string Key(int id)
		{
			return "#" + id;
		}
	}
}
