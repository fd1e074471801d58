namespace Brivelin.CyAEC.Elements.Stair
{
  #region eStairMaterial
  ///<summary>Indicates the treads material</summary>
  public enum eStairMaterial
  {
		/// <summary> Handrail </summary>
    Handrail,
		/// <summary> Newel </summary>
    Newel,
		/// <summary> Staves </summary>
    Staves,
		/// <summary> Covering </summary>
    Covering,
		/// <summary> Steps </summary>
    Steps,
		/// <summary> Stringboard </summary>
    Stringboard,
		/// <summary> Flightpanel </summary>
    Flightpanel
  };
  #endregion

  #region eStairType
  ///<summary>Indicates the types of stairways</summary>
  public enum eStairType
  {
    ///<summary>Wooden Staircase</summary>
    WoodenStaircase = 0,
    ///<summary>Solid Staircase</summary>
    SolidStaircase = 1,
    ///<summary>Wooden Landing</summary>
    WoodenLanding = 2,
    ///<summary>Solid Landing</summary>
    SolidLanding = 3
  }
  #endregion

  #region eStairMenuType
  ///<summary>Indicates the General menu's type</summary>
  public enum eStairMenuType
  {
    ///<summary>Straight Staircase</summary>
    StraightStairCase,
    ///<summary>Angle Staircase</summary>
    AngleStairCase,
    ///<summary>Landing Staircase</summary>
    LandingStairCase
  }
  #endregion

  #region eReplacementViewType
  ///<summary>Indicates the types of replacement view</summary>
  public enum eReplacementViewType
  {
		/// <summary> viewDefault </summary>
    viewDefault = 0,
    /// <summary> viewHalfHalf </summary>
    viewHalfHalf = 1,
		/// <summary> viewOnlyHalf </summary>
		viewOnlyHalf = 2,
    /// <summary> viewWithPartingLines </summary>
    viewWithPartingLines = 3
  }
  #endregion

	#region eNewelNStaves
	/// <summary>
	/// To determines the Newel and staves type
	/// </summary>
	public enum eNewelNStaves
	{
		/// <summary> Round </summary>
		Round = 0,
		/// <summary> Square </summary>
		Square = 1,
		/// <summary> Freeform  </summary>
		Freeform = 2
	}
	#endregion

  #region eRailform
  /// <summary>
  /// Indicates shape of toRail
  /// </summary>
  public enum eRailform
  {
    /// <summary> No toRail </summary>
    None = 0,

    /// <summary> Kreuzl√§ngsbord </summary>
    Type01 = 1,

    /// <summary> Zangengel√§nder </summary>
    Type02 = 2,

    /// <summary> Doppelsprossengel√§nder </summary>
    Type03 = 3
  };
  #endregion
}
