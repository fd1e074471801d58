/*
 * The side on which a list bar item places its text.
 */
namespace Brivelin.CyGUI.Base
{
	public enum ListBarItemTextAlign
	{
		Bottom,
		Right,
		Top,
		Left,
	}
}
