namespace Brivelin.CyCore.Tools.MultiCopy
{
  /// <summary>
  /// Summary description for MultiCopyDirectionType.
  /// </summary>
  public enum MultiCopyDirectionType
  { 
    /// <summary>
    /// Direction of a multi-copy; DirectionAngle uses a free angle.
    /// </summary>
    Direction0,
    Direction90, 
    Direction180,
    Direction270,
    DirectionAngle
  }
}
