namespace Brivelin.CyGUI
{
	/// <summary>
	/// Stand-in: the error texts of the library. Its resources are not in the sources, so each
	/// text is its resource key.
	/// </summary>
	internal static class ErrorsStrings
	{
		public static string EmptyGuid { get { return "EmptyGuid"; } }
		public static string ButtonGuidParameter { get { return "ButtonGuidParameter"; } }
		public static string ButtonImageParameter { get { return "ButtonImageParameter"; } }
	}
}
