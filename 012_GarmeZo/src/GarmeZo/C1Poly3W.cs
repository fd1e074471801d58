using System.Reflection;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace GarmeZo
{
  /// <summary>
  /// 3D-Polygon der Dachberechnung; Basis der Dachflaechen (GarmeZoSurface).
  /// </summary>
  [DefaultMember("Item")]
  public partial class C1Poly3W
    : Poly3
  {
    public C1Poly3W()
    {
    }

    /// <summary>
    /// Copies points, closed state and tag of the given polygon.
    /// </summary>
    public C1Poly3W(Poly3 poly)
      : base(poly)
    {
    }
  }
}
