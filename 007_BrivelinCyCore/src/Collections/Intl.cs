namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// stand-in: the resource table of the collections' error messages; gives each message's
	/// key back as its text.
	/// </summary>
	internal static class Intl
	{
		internal static string GetString(string key)
		{
			return key;
		}
	}
}
