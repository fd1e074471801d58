namespace Brivelin.CyApp
{
	/// <summary>
	/// The main window keeps one; nothing in the sources reads it.
	/// </summary>
	internal sealed class TrackChangesConfirmMessage
	{
	}
}
