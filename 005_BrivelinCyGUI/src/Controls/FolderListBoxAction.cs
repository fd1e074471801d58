/*
 * What happened to a folder list entry: changed, added, removed, moved, or unspecified.
 */
namespace Brivelin.CyGUI.Controls
{
	public enum FolderListBoxAction
	{
		Unspecified,
		ItemChanged,
		ItemAdded,
		ItemRemoved,
		ItemMoved
	}
}
