namespace DortaRo.Common.Tools
{
  using System.Drawing;

  using Brivelin.CyCore;
  using Brivelin.CyCore.Collections;
  using Brivelin.CyCore.Cursors;
  using Brivelin.CyCore.Tools;
  using Brivelin.CyCore.Views;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.PrilaZo;
  using Brivelin.AECPlus.Tools;
  using Brivelin.CyAEC.Elements;

  /// <summary>
  /// The 3D input tool of the bar, slab and edit tools: AECPlus' ToolMulti3D under the names this
  /// part uses, with the universal 3D cursor.
  /// </summary>
  public class CadTool3dUniversal : ToolMulti3D
  {
    public CadTool3dUniversal(Document doc, BFoil foil, string undoText, Cursor cursor,
      Tool.ExclusiveMode exclusiveMode, ToolPolygon.PolyType polyType)
      : base(doc, foil, undoText, cursor, exclusiveMode, polyType)
    {
    }

    /// <summary>
    /// Kind of the current snap, as the cursor marks it.
    /// </summary>
    public enum eSnapType
    {
      nothing,
      edge,
      intersectionWithEdge,
      point
    }

    public Cursor3dUniversal UniversalCursor3D { get { return this.cursor as Cursor3dUniversal; } }

    /// <summary>
    /// The first snap of the current point: on a line an edge, on an intersection an
    /// intersection with an edge, on a point a point; nothing without a snap (or on a plane).
    /// </summary>
    public eSnapType SnapType
    {
      get
      {
        SnapInfo si = this.SnapInfo;
        if (si == null || si.Count == 0)
          return eSnapType.nothing;
        switch (si[0].Type)
        {
          case SnapData.SnapType.Line: return eSnapType.edge;
          case SnapData.SnapType.Intersection: return eSnapType.intersectionWithEdge;
          case SnapData.SnapType.Point: return eSnapType.point;
          default: return eSnapType.nothing;
        }
      }
    }

    public new Matrix34 ReferenceplaneMatrix
    {
      get { return this.referencePlaneMatrix; }
      set { this.referencePlaneMatrix = value; }
    }

    public new Matrix34 ReferenceplaneMatrixInvers
    {
      get { return this.referencePlaneMatrixInvers; }
      set { this.referencePlaneMatrixInvers = value; }
    }

    public override void CreateCursor()
    {
      this.cursor = new Cursor3dUniversal(this);
    }

    /// <summary>
    /// Local matrix of a bar on the given axis (the bar tools override it; ToolMulti3D asks for
    /// it as its beam matrix).
    /// </summary>
    public virtual Matrix34 GetBarMatrix(Line3 axis)
    {
      return base.GetBeamMatrix(axis);
    }

    public override Matrix34 GetBeamMatrix(Line3 axis)
    {
      return this.GetBarMatrix(axis);
    }

    /// <summary>
    /// Called before and after a new element goes into the document; the plug-in tools add their
    /// properties there.
    /// </summary>
    protected virtual void OnBeforeInsertToDocument(AECElement aec)
    {
    }

    protected virtual void OnAfterInsertToDocument(AECElement aec)
    {
    }

    /// <summary>
    /// Raised when the tool builds its snap buffers (after each element it inserts), so a
    /// plug-in can add its guides to the foil first: the tool's undo text, the view, its 3D map
    /// and the foil.
    /// </summary>
    public delegate void OnAddGuidesEventHandler(string properties, IView activeView, ViewMap3D oldViewMap, BFoil newSectionViewFoil);

    public event OnAddGuidesEventHandler OnAddGuides;

    protected void FireOnAddGuides(string properties, IView activeView, ViewMap3D viewMap, BFoil foil)
    {
      if (this.OnAddGuides != null)
        this.OnAddGuides(properties, activeView, viewMap, foil);
    }

    public override void CreateElementEdgeBuffer()
    {
      if (this.OnAddGuides != null)
      {
        ViewMap3D viewMap = this.CurrentViewMap as ViewMap3D;
        this.FireOnAddGuides(this.undoText, viewMap == null ? Application.ActiveView : viewMap.View, viewMap, this.foil);
      }
      base.CreateElementEdgeBuffer();
    }

    /// <summary>
    /// Rebuilds the snap buffers of element edges and guide rays, so a newly inserted element
    /// snaps too.
    /// </summary>
    protected void ResetElementEdgeBuffer()
    {
      this.tempGuideList.Clear();
      this.CreateElementEdgeBuffer();
    }

    public double GetWorldSnapRadius()
    {
      return this.GetWourldSnapRadius();
    }

    /// <summary>
    /// World snap radius measured on the plane: the view rays through the current point and one
    /// snap radius beside it, cut with the plane. Without a plane, or where a ray runs along it,
    /// the radius at the current point's depth.
    /// </summary>
    public double GetWorldSnapRadiusOnPlane(PlanePN plane)
    {
      ViewMapGeo viewMap = this.CurrentViewMap as ViewMapGeo;
      if (plane == null || !(viewMap is ViewMap3D))
        return this.GetWourldSnapRadius();
      Point snapPoint = viewMap.WCtoDC(this.currentPoint);
      Ray ray = viewMap.GetViewRay(snapPoint);
      Ray ray1 = viewMap.GetViewRay(new Point(snapPoint.X + Application.Settings.Snap.SnapRadius, snapPoint.Y));
      Vector3 p = plane.Intersection(ray.origin, ray.origin + ray.direction);
      Vector3 p1 = plane.Intersection(ray1.origin, ray1.origin + ray1.direction);
      if (p == null || p1 == null)
        return this.GetWourldSnapRadius();
      return System.Math.Max(0.0005, p.GetDistanceTo(p1));
    }

    /// <summary>
    /// Clears the selection state of the objects in model and views, and redraws all views when
    /// asked.
    /// </summary>
    public static void DeSelectObjects(bool updateScreen, Document document, BaseObjectCollList objects)
    {
      if (document == null || objects == null)
        return;
      foreach (BaseObject obj in objects)
      {
        foreach (ViewMan viewMan in document.ViewManContainer)
          obj.Deselect(viewMan);
        obj.IsSelected = false;
      }
      if (updateScreen)
        document.UpdateAllViews(ViewUpdateReason.InvalidateView, null);
    }
  }
}
