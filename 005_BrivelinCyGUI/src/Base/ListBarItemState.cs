/*
 * The three display states of a list bar item: normal, focused and selected.
 */
namespace Brivelin.CyGUI.Base
{
	public enum ListBarItemState
	{
        Normal,
		Focus,
        Selected
	}
}
