namespace Brivelin.CyGUI.Controls.ColorSelection
{
	/// <summary>
	/// Order of the colors in the named colors list. Unsorted keeps the order the colors were read in.
	/// </summary>
	public enum ColorSorting
	{
		Unsorted,
		ByName,
		ByHue
	}
}
