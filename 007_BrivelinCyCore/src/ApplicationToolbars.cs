namespace Brivelin.CyCore
{
	/// <summary>
	/// Summary description for ApplicationToolbars.
	/// </summary>
	public enum ApplicationToolbars
	{
		/// <summary>
		/// Values select which toolbar ToolbarAddTool and related methods address.
		/// </summary>
		Standard = 0,
		Window = 1,
		View3D = 2,
		// Named by the main program's toolbar lookups (008).
		GraphicToolList = 3,
		// Named by ToolbarAddTool of the main program (another version's toolbars).
		AnalysisToolBar,
		IntervalToolBar
	}
}
