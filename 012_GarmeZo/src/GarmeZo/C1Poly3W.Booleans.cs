using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

namespace GarmeZo
{
  public partial class C1Poly3W
  {
    /// <summary>
    /// Vereinigung ebener Polygone: computed in the projection along the main axis of the first
    /// polygon's normal (in plan for a roof surface) and lifted back onto its plane. Empty for
    /// no polygons.
    /// </summary>
    public static Poly3List Union(Poly3List polys)
    {
      if ((polys == null) || (polys.Count == 0))
        return (new Poly3List());
      return (Clip(Poly2Clipper.OperationType.Union, polys[0], polys, new Poly3List()));
    }

    /// <summary>
    /// Differenz: the polygon less the clip polygons, in the projection along the main axis of
    /// its normal (so a plan outline cuts a sloped surface), lifted back onto its plane.
    /// </summary>
    public static Poly3List Difference(Poly3 poly, Poly3List clip)
    {
      Poly3List subject = new Poly3List();
      subject.Add(poly);
      return (Clip(Poly2Clipper.OperationType.Difference, poly, subject, clip));
    }

    /// <summary>
    /// Schnittmenge of two polygons, as Difference, on the first polygon's plane.
    /// </summary>
    public static Poly3List Intersection(Poly3 poly, Poly3 clip)
    {
      Poly3List subject = new Poly3List();
      subject.Add(poly);
      Poly3List clipList = new Poly3List();
      clipList.Add(clip);
      return (Clip(Poly2Clipper.OperationType.Intersection, poly, subject, clipList));
    }

    /// <summary>
    /// Schnittmenge of polygon lists, on the first subject polygon's plane; empty for no subject.
    /// </summary>
    public static Poly3List Intersection(Poly3List subject, Poly3List clip)
    {
      if ((subject == null) || (subject.Count == 0))
        return (new Poly3List());
      return (Clip(Poly2Clipper.OperationType.Intersection, subject[0], subject, clip));
    }

    /// <summary>
    /// Copy without duplicate and collinear points.
    /// </summary>
    public C1Poly3W DeleteAligningPoints()
    {
      C1Poly3W result = new C1Poly3W(this);
      result.RemoveUnnecessaryPoints();
      return (result);
    }

    private static Poly3List Clip(Poly2Clipper.OperationType type, Poly3 reference, Poly3List subject, Poly3List clip)
    {
      Vector3 normal = new Plane(reference).Normal;
      Util.AxisType axis = normal.GetNormalAxis();
      double constant = normal.DotProduct(reference[0]);
      Poly2List result = Poly2Clipper.Clip(type, Project(subject, axis), Project(clip, axis));
      Poly3List polys = new Poly3List();
      foreach (Poly2 poly2 in result)
      {
        C1Poly3W poly3 = new C1Poly3W();
        foreach (Vector2 p in poly2.Points)
          poly3.Points.Add(Lift(p, axis, normal, constant));
        poly3.Closed = true;
        polys.Add(poly3);
      }
      return (polys);
    }

    private static Poly2List Project(Poly3List polys, Util.AxisType axis)
    {
      Poly2List list = new Poly2List();
      for (int i = 0; i < polys.Count; i++)
      {
        Poly2 poly2 = new Poly2();
        foreach (Vector3 p in polys[i].Points)
        {
          switch (axis)
          {
            case Util.AxisType.XAxis: poly2.Points.Add(new Vector2(p.y, p.z)); break;
            case Util.AxisType.YAxis: poly2.Points.Add(new Vector2(p.x, p.z)); break;
            default: poly2.Points.Add(new Vector2(p.x, p.y)); break;
          }
        }
        poly2.Closed = true;
        list.Add(poly2);
      }
      return (list);
    }

    /// <summary>
    /// The point of the plane n·p = constant above the projected point.
    /// </summary>
    private static Vector3 Lift(Vector2 p, Util.AxisType axis, Vector3 n, double constant)
    {
      switch (axis)
      {
        case Util.AxisType.XAxis: return (new Vector3((constant - n.y * p.x - n.z * p.y) / n.x, p.x, p.y));
        case Util.AxisType.YAxis: return (new Vector3(p.x, (constant - n.x * p.x - n.z * p.y) / n.y, p.y));
        default: return (new Vector3(p.x, p.y, (constant - n.x * p.x - n.y * p.y) / n.z));
      }
    }
  }
}
