/*
 * How a list bar item is drawn: as text, as a picture, as both, or as a divider.
 */
namespace Brivelin.CyGUI.Base
{
	public enum ListBarItemStyle
	{
		Text,
		Picture,
		TextAndPicture,
		Divider,
	}
}
