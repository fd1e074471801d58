namespace Brivelin.CyAEC.Elements.Support
{
	#region Enums
	/// <summary>
	/// Defines the type of the support
	/// </summary>
	public enum SupportType
	{
    /// <summary>
    /// Rectangular is 0, so an unset support type reads as Rectangular.
    /// </summary>
    Rectangular = 0,
		Elliptical = 1
	}
	#endregion
}
