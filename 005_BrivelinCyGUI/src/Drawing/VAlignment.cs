namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Vertical alignment.
	/// </summary>
	public enum VAlignment
	{
        Top,
        Center,
        Bottom,
        // names of another version 010 uses
        Middle = Center,
        VALIGN_MIDDLE = Center,
        // names of another version 024 uses
        AlignCenter = Center,
        CENTER = Center,
        VCenter = Center
	}
}
