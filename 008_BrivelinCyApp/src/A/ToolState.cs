using Brivelin.CyCore.Settings;
using Infragistics.Win.UltraWinToolbars;

namespace A
{
	/// <summary>
	/// The setting asked for one tool (ToolBarSettingsApplier records it).
	/// </summary>
	internal class ToolState
	{
		internal readonly ToolBase tool;
		internal readonly eToolBarSetting setting;

		internal ToolState(ToolBase tool, eToolBarSetting setting)
		{
			this.tool = tool;
			this.setting = setting;
		}
	}
}
