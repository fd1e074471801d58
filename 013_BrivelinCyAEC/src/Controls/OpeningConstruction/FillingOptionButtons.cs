namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	/// <summary>
	/// The casement filling choices of the filling control's option set: none, or a solid filling
	/// (gray, blue, honeycomb; each makes a solid filling).
	/// </summary>
	public enum FillingOptionButtons
	{
		Blank,
		SolidGray,
		SolidBlue,
		HoneyComb
	}
}
