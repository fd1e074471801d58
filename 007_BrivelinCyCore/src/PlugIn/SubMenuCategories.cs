namespace Brivelin.CyCore.PlugIn
{
	/// <summary>
	/// Entspricht den einzelnen Kategorien von <see cref="MenuCategories"/>.
	/// </summary>
	public enum SubMenuCategories
	{ 
		/// <summary>
		/// Value 0, matching MenuCategories.PlugInDefined.
		/// </summary>
		PlugInDefined,
		
		/// <summary>
		/// In the File block: File is 10, so its submenus use 110 and up.
		/// </summary>
		FileImport		= 110,
		
		SettingsTopLevel         = 400,
		
		/// <summary>
		/// In the Output block: Output is 60, so its submenus use 600 and up.
		/// </summary>
		ReportsLists		     = 610,
		ReportsRoombook		     = 611,
		Exports2D			     = 620,
		Exports3D			     = 630,
		
		CNCOutput                = 640,
		BatchOutput              = 650,
		/// <summary>
		/// In the Help block: Help is 70, which gives 700 and up.
		/// </summary>
		PlugInHelp		         = 710,
		HelpManuals              = 720,
		FilePlugIn               = 120,
		HelpPlugIn               = PlugInHelp,
		PsiThermUserdefSectionLibrary = 910,
		New2                     = 1010,
		ExtrasPlugIn             = 1110,
		/// <summary>
		/// Placed after the other entries of its menu.
		/// </summary>
		Last                     = int.MaxValue
	}
}
