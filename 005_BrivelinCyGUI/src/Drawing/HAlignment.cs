namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Horizontal alignment.
	/// </summary>
	public enum HAlignment
	{
        Left,
        Center,
        Right,
        // names of another version 010 uses
        RIGHT = Right,
        LEFT = Left,
        CENTER = Center,
        HALIGN_CENTER = Center,
        // names of another version 024 uses
        AlignCenter = Center,
        HCenter = Center
	}
}
