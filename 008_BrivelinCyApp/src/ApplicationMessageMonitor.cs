namespace Brivelin.CyApp
{
	/// <summary>
	/// The window message another program registers to synchronise its user interface with this
	/// one (MDIParent.WndProc handles it).
	/// </summary>
	internal sealed class ApplicationMessageMonitor
	{
		/// <summary>
		/// stand-in: the registered message's name is in no file; the member's own name as text.
		/// </summary>
		internal const string cMESSAGE_NAME_UI_SYNC = "cMESSAGE_NAME_UI_SYNC";

		/// <summary>
		/// The message's WParam: what the sending program asks for.
		/// </summary>
		internal enum UISynchronizeMessageType
		{
			/// <summary>
			/// Place the object in the transfer file in the active view.
			/// </summary>
			PlaceObject
		}
	}
}
