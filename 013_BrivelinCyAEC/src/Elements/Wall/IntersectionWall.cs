using System;

namespace Brivelin.CyAEC.Elements.Wall {
  /// <summary>
  /// A class holding an intersecting wall and its related position
  /// </summary>
  public class IntersectionWall {
    /// <summary>
    /// Only the Guid is kept, not the wall reference, so the wall must be looked up again by Guid.
    /// </summary>
    private Guid wallGuid;
    private IntersectionLocation location;

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="wall">An intersecting wall</param>
    /// <param name="loc">Location of the intersecting wall</param>
    public IntersectionWall(BaseWall wall, IntersectionLocation loc) {
      // A null wall throws here.
      this.wallGuid = wall.ObjectGuid;
      this.location = loc;
    }

    /// <summary>
    /// Guid of the intersecting wall
    /// </summary>
    public Guid WallGuid {
      get { return this.wallGuid; }
    }

    /// <summary>
    /// Location of intersecting wall
    /// </summary>
    public IntersectionLocation Location {
      get { return this.location; }
    }
  }
}
