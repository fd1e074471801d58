namespace Brivelin.CyCore.Settings
{
	/// <summary>
	/// Summary description for eToolBarSetting.
	/// </summary>
	public enum eToolBarSetting
	{
		/// <summary>
		/// Setting values: visible is bit 0 and disable_tooltip is bit 1, so 3 means visible with
		/// no tooltip.
		/// </summary>
		invisible			= 0x0000,
		visible				= 0x0001,
		disable_tooltip		= 0x0002,
		// Named by the main program's toolbar settings (008).
		Disable				= 0x0004,
		FUNCTION_NOT_AVAILABLE	= 0x0008,
		// Named by 002's DocumentViewer.
		ToolBarOption1		= 0x0010,
		// names of another version 010 uses
		Hidden = invisible,
		Visible = visible,
		// names of another version 024 uses
		Hide = invisible,
		dropdown = 0x0020
	}
}
