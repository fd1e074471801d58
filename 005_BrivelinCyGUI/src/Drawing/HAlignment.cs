namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Horizontal alignment.
	/// </summary>
	public enum HAlignment
	{
        Left,
        Center,
        Right
	}
}
