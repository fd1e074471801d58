using Infragistics.Win.UltraWinToolbars;

namespace Brivelin.CyApp
{
	/// <summary>
	/// The toolbar settings at the start: once the core's and the plug-ins' tools are made, the
	/// settings the licence state allows are adjusted (SpecialToolMoved) and applied to the tools
	/// (RegisterFoilCategoryTools) through ToolBarSettingsApplier, which nothing else calls.
	/// </summary>
	internal static class ToolbarHelper
	{
		public static void SpecialToolMoved()
		{
			A.ToolBarSettingsApplier.AdjustSettings();
		}

		public static void RegisterFoilCategoryTools(RootToolsCollection tools)
		{
			A.ToolBarSettingsApplier.ApplySettings(tools);
		}
	}
}
