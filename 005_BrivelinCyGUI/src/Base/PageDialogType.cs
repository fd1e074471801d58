namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Says whether pages are shown as a list or as a tree.
	/// </summary>
	public enum PageDialogType
	{
        ListDialog,
        TreeDialog,
        // names of another version the 013 files use
        Overview,
        RuntimeOnly,
        ModalDialog,
        // name of another version 006 uses
        singlePageMode,
        // names of another version 010 uses
        Singular = singlePageMode
	}
}
