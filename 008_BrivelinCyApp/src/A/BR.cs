using Infragistics.Win.UltraWinToolbars;

namespace A
{
	/// <summary>
	/// The setting recorded for a tool (ToolBarSettingsApplier.GetToolState).
	/// </summary>
	internal static class BR
	{
		internal static ToolState L(ToolBase tool)
		{
			return ToolBarSettingsApplier.GetToolState(tool);
		}
	}
}
