namespace Brivelin.CyCore
{
	/// <summary>
	/// Summary description for ApplicationMenubarEntry.
	/// </summary>
	public enum ApplicationMenubarEntry
	{
		/// <summary>
		/// Only member; value zero is what the menubar parameter of MenuebarAddTool selects.
		/// </summary>
		views = 0,
		// The tools menu, the one MenubarAddTool of the main program supports.
		TOOLS
	}
}
