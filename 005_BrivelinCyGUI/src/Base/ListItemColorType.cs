/*
 * Color slots for list items: background, border and text for the normal, focused and selected
 * states, plus a divider.
 */
namespace Brivelin.CyGUI.Base
{
	public enum ListItemColorType
	{
		Background,
		Border,
		Text,
		FocusBackground,
		FocusBorder,
        SelectedBackground,
        SelectedBorder,
        Divider,
        SelectedText,
        FocusText
    }
}
