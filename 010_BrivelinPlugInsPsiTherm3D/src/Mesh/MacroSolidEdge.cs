/*
 * Holds an edge as two node indices (both -1 by default) and tests whether a line is parallel to a
 * plane.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
  using System;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo3D;

  /// <summary>
  /// Kante eines Solid-Macros, gegeben durch zwei Knotenindizes
  /// </summary>
  public class MacroSolidEdge
  {
    public int n1 = -1;
    public int n2 = -1;

    public MacroSolidEdge(int n1, int n2)
    {
      this.n1 = n1;
      this.n2 = n2;
    }

    /// <summary>
    /// The line counts as parallel when its two endpoints' plane distances differ by less than tol;
    /// for example, 2.0 and 2.00005 with tol 1e-4.
    /// </summary>
    public static bool IsParallelTo(Plane plane, Line3 l3, double tol)
    {
      double v1 = plane.GetDistance(l3.p1);
      double v2 = plane.GetDistance(l3.p2);
      if (Math.Abs(v1-v2)<tol)
      {
        return true;
      }
      return false;
    }
  }
}
