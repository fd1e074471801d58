namespace Brivelin.CyCore.Export
{
	/// <summary>
	/// Constants of the report export.
	/// </summary>
	internal static class Constants
	{
		/// <summary>
		/// Stands between an export file's name and its document type (the extension dot).
		/// </summary>
		internal const string ListLabelFill = ".";
	}
}
