namespace Brivelin.CyAEC.Elements
{
	#region Enumerations

	/// <summary>
	/// Values are set explicitly, so reordering the members keeps each number. None is 0, which is
	/// the value of an unset field.
	/// </summary>
	public enum TreeMutationReason
  {
    ///<summary>None</summary>
    None = 0,
    ///<summary>Inserted</summary>
    Inserted = 1,
    ///<summary>Removed</summary>
    Removed = 2,
    ///<summary>Changed</summary>
    Changed = 3,
    ///<summary>ExChanged</summary>
    ExChanged = 4,
    ///<summary>Transformed</summary>
    Transformed = 5,
    ///<summary>The parent changed (name of another version)</summary>
    ChangedParent = 6
  }
	/// <summary>
	/// Outer is 0, so a WallType field that is never assigned reads as Outer rather than as an
	/// inner wall.
	/// </summary>
	public enum WallType
	{
		Outer = 0,
		CarryingInner = 1,
		NotCarryingInner = 2,
		LightWeight = 3,
		Moveable = 4,
		DivideRoom = 5,
		Dormer = 6,
		UnderBeam = 7,
		UpstandBeam = 8,
		// the insertion wall types of other versions (IsInsertionWall reads them as a range).
		MasterExternal = 9,
		MasterInternal = 10,
		// name of another version 006 uses
		nwSingleWall = Outer
	}
	public enum bearerAreaType
	{
		//Auflagerfl‰che (f¸r GF- und UF-Ermittlung)
		ContactArea = 0,
		//Oberfl‰che (f¸r Innenputzflaeche)
		SurfaceArea = 1
	}
	public enum WallAreaType
	{
		//Kontaktfl‰che (f¸r GF- und UF-Ermittlung)
		ContactArea = 0,
		//Oberfl‰che (f¸r Innenputzflaeche)
		SurfaceArea = 1
	}

  ///<summary>Indicates the stairway's side</summary>
  public enum eStairSide
  {
    ///<summary>Center</summary>
    Center,
    ///<summary>Left</summary>
    Left,
    ///<summary>Right</summary>
    Right,
    ///<summary>Center (the name of another version)</summary>
    Middle = Center
  }

	/// <summary>
	/// The values are implicit (0 to 5). Inserting a member shifts the number of every member after
	/// it.
	/// </summary>
	public enum WallFaceLocation
	{
		Right,
		Rear,
		Left,
		Front,
		Top,
		Bottom,
		Back = Left
	}

	public enum WallLocation
	{
		Front,
		Left,
		Right
	}

  public enum WallSideNumInput
  {
    None,
    Left,
    Axis,
    Right
  }

	#endregion
}
