namespace Brivelin.CyCore.PlugIn
{
	/// <summary>
	/// Wenn eine neue Kategorie hinzugefügt wird, muss der Verweis
	/// <see cref="SubMenuCategories"/> aktualisiert werden!
	/// </summary>
	public enum MenuCategories
	{ 
		/// <summary>
		/// Value 0; the fixed categories step by ten so each can own a block of SubMenuCategories
		/// numbers.
		/// </summary>
		PlugInDefined,
		File		= 10,
		Edit		= 20,
		View		= 30,		
		Settings	= 40,
		Window		= 50,
		Output		= 60,
		/// <summary>
		/// SubMenuCategories values are this number times ten plus an offset, for example Help 70
		/// gives PlugInHelp 710.
		/// </summary>
		Help		= 70,
		Optimize	= 80,
		Project		= 90,
		New			= 100,
		Extras		= 110,
		// Named by the main program's plug-in menu entries of another version (008 MDIParent.PlugIns.cs).
		PlugInAnalysisMenu	= 120,
		PlugInIntervalMenu	= 130,
		PlugInWizardMenu	= 140
	}
}
