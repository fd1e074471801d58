// stand-in: the part's own string resources (not had; its keys are StaticKeys and the names the
// callers pass); each text is its key.
namespace Brivelin.MeltaBex
{
	internal static class ResourceHelper
	{
		/// <summary>Gives the key as text; no resources are read.</summary>
		internal static string GetString(string name)
		{
			return name;
		}
	}
}
