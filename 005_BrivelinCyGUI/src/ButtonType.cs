/*
 * Button behaviors: popup, push and check, numbered 0 to 2.
 */
namespace Brivelin.CyGUI
{
	public enum ButtonType
	{
		PopupButton,
		PushButton,
		CheckButton
	}
}
