/*
 * Mouse button choices, with Any as the first value, 0.
 */
namespace Brivelin.CyGUI.Base
{
	public enum MouseButtonType
	{
        Any,
        Left,
        Middle,
        Right
    }
}
