namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Vertical alignment.
	/// </summary>
	public enum VAlignment
	{
        Top,
        Center,
        Bottom
	}
}
