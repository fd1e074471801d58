using System;
using System.Runtime.InteropServices;
using System.Reflection;

using Brivelin.CyMath;

namespace GarmeZo
{
  /// <summary>
  /// Holds extra data for a roof edge. A new edge is active, has type 0 by default and has no
  /// neighbour.
  /// </summary>
  public class GarmeZoEdgeInfo
  {
    /// <summary>
    /// Edge types (TypeID): S1S1 eaves, S1S2 and S1S5 the upper edges, S1S4 verge, S1S6 and
    /// EDGETEMPLATEID the edges that meet another roof surface (the callers test 6 and 7 together).
    /// </summary>
    public const int S1S1 = 1;
    public const int S1S2 = 2;
    public const int S1S4 = 4;
    public const int S1S5 = 5;
    public const int S1S6 = 6;
    public const int EDGETEMPLATEID = 7;

    public GarmeZoEdgeInfo(GarmeZoSurface parent, int typ)
    {
      Init();
      parentSurface = parent;
      typeID = typ;
    }
    public GarmeZoEdgeInfo(GarmeZoSurface parent)
    {
      Init();
      parentSurface = parent;
    }
    public GarmeZoEdge CrossReference
    {
      get { return (crossReference); }
      set { crossReference = value; }
    }

    public object NcComponent
    {
      get { return (ncComponent); }
      set { ncComponent = value; }
    }

    public int TypeID
    {
      get { return (typeID); }
      set { typeID = value; }
    }

    public bool IsActive
    {
      get { return (isActive); }
      set { isActive = value; }
    }

    public GarmeZoEdge NeighbourEdge
    {
      get { return (neighbourEdge); }
      set { neighbourEdge = value; }
    }

    public GarmeZoSurface ParentSurface
    {
      get { return (parentSurface); }
      set { parentSurface = value; }
    }

    public GarmeZoSurface NeighbourSurface
    {
      get { return (neighbourSurface); }
      set { neighbourSurface = value; }
    }

    private void Init()
    {
      this.typeID = 0;
      this.isActive = true;
      this.neighbourEdge = null;
      this.neighbourSurface = null;
      this.ncComponent = null;
      this.crossReference = null;
    }

    private int typeID;
    private bool isActive;
    private GarmeZoEdge neighbourEdge;
    private GarmeZoSurface parentSurface;
    private GarmeZoSurface neighbourSurface;
    private Object ncComponent;
    private GarmeZoEdge crossReference;
  }

  /// <summary>
  /// GarmeZoEdge: Kantenpunkt einer Dachflche (C1Poly3W)
  /// </summary>
  [DefaultMember("Item")]
  public partial class GarmeZoEdge
    : Vector3
  {
    #region Member

    public GarmeZoEdge(double x, double y, double z, object t)
      : base(x, y, z, t)
    {
      // Callers hand the edge info in as the tag and read it back through Info.
      this.info = t as GarmeZoEdgeInfo;
    }

    /// <summary>
    /// Info must be set first, or reading TypeID throws.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public bool IsTyp(int typ)
    {
      return ((Info.TypeID == typ) ? true : false);
    }
    #endregion
  }
}
