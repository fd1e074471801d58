using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;

namespace GarmeZo
{
  public partial class GarmeZoSection
  {
    /// <summary>
    /// The crease whose rafter line the given line meets, the point written into interPt. The
    /// last crease takes any crossing of the lines, the others only one within both.
    /// </summary>
    public GarmeZoCreaseBase GetIntersectionPoint(Line2 topLine, Vector2 interPt)
    {
      for (int i = 0; i < this.mRoofCreases.Count; i++)
      {
        GarmeZoCreaseBase crease = GetCrease(i);
        Line2.IntersectLineResult r = crease.GetRafterLine().IntersectLine(topLine, interPt);
        if (r == Line2.IntersectLineResult.None)
          continue;
        if ((i == this.mRoofCreases.Count - 1) || (r == Line2.IntersectLineResult.InsideBoth))
          return (crease);
      }
      return (null);
    }

    /// <summary>
    /// Hoehe der Dachflaeche im horizontalen Abstand distance von der Wandlinie: on the rafter
    /// line of the crease that spans it (the last crease beyond its end). False without creases
    /// or in front of the first eaves point.
    /// </summary>
    public bool ComputeHeightInDistance(double distance, DoubleObject height)
    {
      for (int i = 0; i < this.mRoofCreases.Count; i++)
      {
        GarmeZoCreaseBase crease = GetCrease(i);
        Line2 rafter = crease.GetRafterLine();
        if (distance < rafter.p1.x)
          return (false);
        if ((distance <= rafter.p2.x) || (i == this.mRoofCreases.Count - 1))
        {
          height.Value = rafter.p1.y + (distance - rafter.p1.x) * Util.Tan(crease.Pitch);
          return (true);
        }
      }
      return (false);
    }
  }
}
