namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Texts of the debug and exception messages the dialogs log or throw.
	/// </summary>
	internal sealed class DebugMsgs
	{
		private DebugMsgs()
		{
		}

		public const string ShowDialog_InappropriateDataObject = "The data object does not provide dialog pages.";
		public const string InitializeDialog = "Dialog initialization failed.";
	}
}
