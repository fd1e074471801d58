namespace Brivelin.CyAEC.Elements.Roof
{
	#region VergeDetailsSlicePlane
	/// <summary>
	/// Slice plane of a verge detail with the roof sections above and below it on the opposite
	/// side.
	/// </summary>
	class VergeDetailsSlicePlane
	{
		/// <summary>
		/// Opposite roof section above the slice.<br></br>
		/// </summary>
		public RoofSection upElevOpp;

		/// <summary>
		/// Opposite roof section below the slice.<br></br>
		/// </summary>
		public RoofSection downElevOpp;
	}
	#endregion
}
