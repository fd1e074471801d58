using Infragistics.Win.UltraWinToolbars;

namespace A
{
	/// <summary>
	/// The setting recorded for a tool (ToolBarSettingsApplier.GetToolState).
	/// </summary>
	internal static class ToolStateLookup
	{
		internal static ToolState GetToolState(ToolBase tool)
		{
			return ToolBarSettingsApplier.GetToolState(tool);
		}
	}
}
