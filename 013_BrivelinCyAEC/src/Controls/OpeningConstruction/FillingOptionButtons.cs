namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	/// <summary>
	/// The filling options of a casement's filling page, in the order of its option set.
	/// </summary>
	public enum FillingOptionButtons
	{
		Blank,
		SolidGray,
		SolidBlue,
		HoneyComb
	}
}
