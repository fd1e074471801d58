namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// stand-in: the resource table of the collections' error messages; gives each message's
	/// key back as its text (the arguments go into no text).
	/// </summary>
	internal static class Intl
	{
		internal static string GetString(string key, params object[] args)
		{
			return key;
		}
	}
}
