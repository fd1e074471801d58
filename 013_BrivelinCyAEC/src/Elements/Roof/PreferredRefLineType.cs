namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Preferred orientation of a verge detail's reference line.
	/// </summary>
	public enum PreferredRefLineType
	{
		/// <summary>
		/// The reference line runs through the mid point (the default of the verge geometry).
		/// </summary>
		MID_POINT
	}
}
