namespace Brivelin.MeltaBex.Structures
{
	/// <summary>
	/// Names shared with the desktop application.
	/// </summary>
	internal static class Constants
	{
		/// <summary>
		/// The pipe the desktop application listens on (its start-event pipe).
		/// </summary>
		internal const string PipeAppName = "CyStartEventPipe";
	}
}
