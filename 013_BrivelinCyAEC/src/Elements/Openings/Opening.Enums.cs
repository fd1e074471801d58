namespace Brivelin.CyAEC.Elements.Openings
{
  /// <summary>
  /// Default is 0, so an unset representation field reads as Default.
  /// </summary>
  public enum OpeningRepresentationType
  {
    Default      = 0,
    ObjectMesh   = 1,
    ObjectSymbol = 2
  }

  /// <summary>
  /// None is 0, so an unset sill field means no sill.
  /// </summary>
  public enum SillType
  {
    None    = 0,
    Massive = 1,
    Profile = 2,
  }

  /// <summary>
  /// None is 0, so an unset frame field means no door frame.
  /// </summary>
  public enum DoorFrameType
  {
    None      = 0,
    Block     = 1,
    Enclosing = 2
  }

  /// <summary>
  /// None is 0, so an unset rabbet field means no rabbet.
  /// </summary>
  public enum RabbetType
  {
    None    = 0,
    Inside  = 1,
    Outside = 2,
    // names of other versions the 013 files use: same-meaning values, the rest added at the end.
    Middle
  }
  /// <summary>
  /// Wall is 0, so an unset hole field reads as a wall hole.
  /// </summary>
  public enum HoleType
  {
    Wall    = 0,   
    Ceiling = 1,
    Floor   = 2
  }
}
