using Brivelin.CyCore.Settings;
using Infragistics.Win.UltraWinToolbars;

namespace A
{
	/// <summary>
	/// The setting asked for one tool (ToolBarSettingsApplier records it).
	/// </summary>
	internal class ZR
	{
		internal readonly ToolBase tool;
		internal readonly eToolBarSetting ee;

		internal ZR(ToolBase tool, eToolBarSetting setting)
		{
			this.tool = tool;
			this.ee = setting;
		}
	}
}
