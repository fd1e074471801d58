using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

namespace GarmeZo
{
  public partial class GarmeZoEdge
  {
    /// <summary>
    /// Position of this edge point in its parent surface, or -1 without one.
    /// </summary>
    private int IndexInSurface()
    {
      if (this.info == null || this.info.ParentSurface == null)
        return (-1);
      Vector3List points = this.info.ParentSurface.Points;
      for (int i = 0; i < points.Count; i++)
      {
        if (object.ReferenceEquals(points[i], this))
          return (i);
      }
      return (-1);
    }

    /// <summary>
    /// Following edge point of the parent surface (the first after the last); null without a
    /// parent surface.
    /// </summary>
    public GarmeZoEdge NextEdge
    {
      get
      {
        int index = IndexInSurface();
        if (index < 0)
          return (null);
        Vector3List points = this.info.ParentSurface.Points;
        return (points[(index + 1) % points.Count] as GarmeZoEdge);
      }
    }

    /// <summary>
    /// Preceding edge point of the parent surface (the last before the first); null without a
    /// parent surface.
    /// </summary>
    public GarmeZoEdge PrevEdge
    {
      get
      {
        int index = IndexInSurface();
        if (index < 0)
          return (null);
        Vector3List points = this.info.ParentSurface.Points;
        return (points[(index + points.Count - 1) % points.Count] as GarmeZoEdge);
      }
    }

    /// <summary>
    /// End point of the edge: the following edge point of the surface.
    /// </summary>
    public Vector3 P2
    {
      get { return (this.NextEdge); }
    }
  }
}
