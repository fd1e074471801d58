using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

namespace GarmeZo
{
  public partial class GarmeZoSurface
  {
    /// <summary>
    /// Flaeche gehoert zu einer Gaupe (der Querschnitt ihres Rueckens ist ein Gaupenquerschnitt)
    /// </summary>
    public bool IsFromDormer
    {
      get { return ((mParentCrease != null) && (mParentCrease.ParentSection != null) && mParentCrease.ParentSection.IsDormer); }
    }

    /// <summary>
    /// Flaeche ist eine Gaupenwange (ihr Ruecken ist eine Wange)
    /// </summary>
    public bool IsDormerWing
    {
      get { return ((mParentCrease != null) && mParentCrease.IsDormerWing); }
    }

    /// <summary>
    /// Appends an edge point; the edge keeps its own info.
    /// </summary>
    public void Add(GarmeZoEdge edge)
    {
      this.Points.Add(edge);
    }

    /// <summary>
    /// Replaces the points by edge points of this surface (types taken over from edge points of
    /// the source) and takes over the closed state.
    /// </summary>
    public void SetCoordinates(Poly3 poly)
    {
      this.Points.Clear();
      for (int i = 0; i < poly.PointCount; i++)
      {
        Vector3 point = poly[i];
        GarmeZoEdge source = point as GarmeZoEdge;
        int typ = ((source != null) && (source.Info != null)) ? source.Info.TypeID : 0;
        this.Points.Add(new GarmeZoEdge(point.x, point.y, point.z, new GarmeZoEdgeInfo(this, typ)));
      }
      this.Closed = poly.Closed;
    }

    /// <summary>
    /// Inneres Loch anfuegen
    /// </summary>
    public void AddHole(GarmeZoSurface hole)
    {
      if (this.holes == null)
        this.holes = new Poly3List();
      hole.SetParentSurface(this);
      this.holes.Add(hole);
    }

    /// <summary>
    /// Waagerechten Querschnitt (Sprosse) anfuegen; ohne Index bekommt sie ihre Position.
    /// </summary>
    public void AddRung(GarmeZoSurface rung)
    {
      if (this.rungs == null)
        this.rungs = new Poly3List();
      rung.SetParentSurface(this);
      if (rung.RungIndex < 0)
        rung.RungIndex = this.rungs.Count;
      this.rungs.Add(rung);
    }

    /// <summary>
    /// The edge at the given point index (the point itself); null where the point is no edge.
    /// </summary>
    public new GarmeZoEdge GetEdge(int index)
    {
      return (this.Points[index] as GarmeZoEdge);
    }

    /// <summary>
    /// Info of the edge at the given point index; null where the point is no edge.
    /// </summary>
    public GarmeZoEdgeInfo GetEdgeInfo(int index)
    {
      GarmeZoEdge edge = this.Points[index] as GarmeZoEdge;
      return ((edge != null) ? edge.Info : null);
    }

    /// <summary>
    /// The edge points of the surface, with those of the holes after them when asked.
    /// </summary>
    public Vector3List GetEdgeList(bool withHoles)
    {
      Vector3List list = new Vector3List();
      list.AddRange(this.Points);
      if (withHoles && (this.holes != null))
      {
        for (int i = 0; i < this.holes.Count; i++)
          list.AddRange(this.holes[i].Points);
      }
      return (list);
    }

    /// <summary>
    /// First edge of the given type; null if there is none.
    /// </summary>
    public GarmeZoEdge FindEdge(int typ)
    {
      foreach (Vector3 point in this.Points)
      {
        GarmeZoEdge edge = point as GarmeZoEdge;
        if ((edge != null) && (edge.Info != null) && edge.IsTyp(typ))
          return (edge);
      }
      return (null);
    }

    /// <summary>
    /// Edge of the given type that starts or ends at the point (within accuracy).
    /// </summary>
    public GarmeZoEdge FindEdge(int typ, Vector3 point, double accuracy)
    {
      return (FindEdge(null, true, typ, point, accuracy));
    }

    /// <summary>
    /// The other edge of this surface that starts or ends at the point (within accuracy), for
    /// the edge given: the one it meets there.
    /// </summary>
    public GarmeZoEdge FindEdge(GarmeZoEdge edge, Vector3 point, double accuracy)
    {
      return (FindEdge(edge, false, 0, point, accuracy));
    }

    /// <summary>
    /// As FindEdge(edge, point, accuracy), of the given type only.
    /// </summary>
    public GarmeZoEdge FindEdge(GarmeZoEdge edge, int typ, Vector3 point, double accuracy)
    {
      return (FindEdge(edge, true, typ, point, accuracy));
    }

    /// <summary>
    /// The edge whose segment holds the point (within accuracy) and which does not run along
    /// dir: the edge a line in direction dir ends on there.
    /// </summary>
    public GarmeZoEdge FindEdge(Vector3 point, Vector3 dir, double accuracy)
    {
      if (point == null)
        return (null);
      foreach (Vector3 p in this.Points)
      {
        GarmeZoEdge edge = p as GarmeZoEdge;
        if ((edge == null) || (edge.P2 == null))
          continue;
        Vector3 along = edge.P2 - edge;
        double length2 = Vector3.DotProduct(along, along);
        if (length2 < 1e-12)
          continue;
        if ((dir != null) && (dir.Length > 1e-12) && (Vector3.CrossProduct(Vector3.Normalize(along), Vector3.Normalize(dir)).Length < 1e-6))
          continue;
        double length = System.Math.Sqrt(length2);
        double t = Vector3.DotProduct(point - edge, along) / length2;
        if ((t * length >= -accuracy) && ((t - 1.0) * length <= accuracy) && ((edge + along * t).GetDistanceTo(point) <= accuracy))
          return (edge);
      }
      return (null);
    }

    private GarmeZoEdge FindEdge(GarmeZoEdge other, bool byType, int typ, Vector3 point, double accuracy)
    {
      if (point == null)
        return (null);
      foreach (Vector3 p in this.Points)
      {
        GarmeZoEdge edge = p as GarmeZoEdge;
        if ((edge == null) || object.ReferenceEquals(edge, other))
          continue;
        if (byType && ((edge.Info == null) || !edge.IsTyp(typ)))
          continue;
        Vector3 end = edge.P2;
        if (edge.NearEqual(point, accuracy) || ((end != null) && end.NearEqual(point, accuracy)))
          return (edge);
      }
      return (null);
    }
  }
}
