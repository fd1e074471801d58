/*
 * Whether a list bar is laid out vertically or horizontally.
 */
namespace Brivelin.CyGUI.Base
{
	public enum ListBarStyle
	{
		Vertical,
		Horizontal,
	}
}
