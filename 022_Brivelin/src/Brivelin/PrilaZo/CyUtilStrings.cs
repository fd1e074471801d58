namespace Brivelin.PrilaZo
{
	/// <summary>
	/// Common texts of the library. strSource is a resource key and returns its own name
	/// (the resources are not part of the build).
	/// </summary>
	public static class CyUtilStrings
	{
		/// <summary>Separator between the extensions of a file dialog filter.</summary>
		public const string SemicolonWithSpace = "; ";

		public static string strSource { get { return "strSource"; } }
	}
}
