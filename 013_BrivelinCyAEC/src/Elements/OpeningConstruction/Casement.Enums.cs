namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
  #region Enumerations

	/// <summary>
	/// Defines the type of the window.
	/// </summary>
	public enum CasementType
	{
		/// <summary>
		/// Values are fixed explicitly from 0 to 13. A new type must take a number not yet used.
		/// </summary>
		Fixed			= 0,
		Turn			= 1,
		Hopper			= 2,
		Awning			= 3,
		TurnTilt		= 4,
		LiftTurn		= 5,
		HoriPivot		= 6,
		VertPivot		= 7,
		Slide			= 8,
		LiftSlide		= 9,
		Fold			= 10,
		LiftSlideTilt	= 11,
		Swing		 	= 12,
    SlideTilt     = 13
	}

	/// <summary>
	/// Defines to which side the casement is hinged.
	/// </summary>
	public enum HingePlacement
	{
		/// <summary>
		/// Explicit values 0 to 3 keep each placement's number independent of member order.
		/// </summary>
		Left   = 0,
		Right  = 1,
		Top    = 2,
		Bottom = 3
	}

  /// <summary>
  /// Special flags to define more properties of the casement.
  /// </summary>
  [System.Flags]
  public enum CasementFlags
  {
    /// <summary> Corner Casement will create rectangular frame automatically. </summary>
    CreateFrame = 1,
    /// <summary> The casement opens first.</summary>
    OpensFirst = 2,
    /// <summary> The casement will opend to the Outside.</summary>
    OpensOutside = 4,
    /// <summary> The casement is for a Door.</summary>
    Door = 8
  }

  /// <summary>
  /// Special flags to define more properties of the top construction.
  /// </summary>
  [System.Flags]
  public enum ConstructionFlags
  {
    /// <summary> The construction is for a Door.</summary>
    Door     = 1,
    /// <summary> Show over wall barrier.</summary>
    UseParapet    = 2,
    // names of other versions the 013 files use: same-meaning values, the rest added at the end.
    Standard = 0
  }


  #endregion
}
