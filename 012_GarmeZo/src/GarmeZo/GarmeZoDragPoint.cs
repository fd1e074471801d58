using System.Reflection;

using Brivelin.CyMath;

namespace GarmeZo
{
  /// <summary>
  /// Zugpunkt eines Daches: Abstand (x), berstand (y) und Dachwinkel (z).
  /// </summary>
  [DefaultMember("Item")]
  public class GarmeZoDragPoint
    : Vector3
  {
    /// <summary>
    /// The drag point type is kept in Tag as a double and has to be cast back to read it.
    /// </summary>
    public GarmeZoDragPoint(double distanceX, double overhangY, double angle, eGarmeZoDragPointType type)
    {
      x = distanceX;
      y = overhangY;
      z = angle;
      Tag = new DoubleObject((double)type);
    }

    public double DistanceX { get { return (x); } }
    public double OverhangY { get { return (y); } }
    public double Angle { get { return (z); } }
  }
}
