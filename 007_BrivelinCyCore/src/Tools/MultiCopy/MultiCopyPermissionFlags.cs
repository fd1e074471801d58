/*
 * Combinable int flags, one bit per member; the Plane values take bits 0 to 3 and the Direction
 * values take bits 4 to 9.
 */
namespace Brivelin.CyCore.Tools.MultiCopy
{
  /// <summary>
  /// Summary description for MultiCopyPermissionFlags.
  /// </summary>
  [System.Flags] public enum MultiCopyPermissionFlags:int
  { 
    PlaneXY                  = 1,
    PlaneXZ                  = 1<<1,
    PlaneYZ                  = 1<<2,
    PlaneSelf                  = 1<<3,
    
    /// <summary>
    /// Example: PlaneXY | Direction90 is 1 + 32 = 33.
    /// </summary>
    Direction0               = 1<<4,
    Direction90              = 1<<5, 
    Direction180             = 1<<6,
    Direction270             = 1<<7,
    DirectionAngle           = 1<<8,
    DirectionIncreaseAngle   = 1<<9
  }
}
