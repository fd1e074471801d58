/*
 * Draws a face group of a 3D macro mesh as filled polygons in a 2D section view. The constructor
 * stores the section view manager's transform and its inverse. Each Draw takes every surface's
 * node coordinates from the parent detail's mesh and maps them through the inverse into the
 * section plane. It then converts them to device points and fills them in one color. The object
 * takes no part in snapping, selection, transformation or line export.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm3D.V2D
{
  [Serializable()]
  class V2DMeshFaceGroup : V2DObject
  {
    private PVAtoView3DData faceGroup = null;

    private ViewManSection viewManSecRef = null;
    private Matrix4 m4C_to_WC = null;
    /// <summary>
    /// Computed once in the constructor, so a later change to the manager's transform does not
    /// reach this object.
    /// </summary>
    private Matrix4 m4WC_to_C = null;

    private Color color = Color.Empty;

    //==========================================================================

    public V2DMeshFaceGroup(PVAtoView3DData group, ViewManSection viewMan, Color fillColor, V2DObjectBehaviorFlags flags)
      : base(flags)
    {
      faceGroup = group;
      viewManSecRef = viewMan;
      color = fillColor;
      m4C_to_WC = viewManSecRef.Transform;
      m4WC_to_C = new Matrix4(m4C_to_WC.Inverse());
    }
    public V2DMeshFaceGroup(V2DMeshFaceGroup other)
      : base(other)
    {
      // The copy shares the face group, manager and matrices by reference.
      faceGroup = other.faceGroup;
      viewManSecRef = other.viewManSecRef;
      color = other.color;
      m4C_to_WC = other.m4C_to_WC;
      m4WC_to_C = other.m4WC_to_C;
    }
    protected V2DMeshFaceGroup(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
    }

    //==========================================================================

    public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
    {
      // A fixed 0.1 by 0.1 box at the origin, independent of the faces.
      return new V2DBoundingBox(new BBox2(0, 0, 0.1, 0.1));
    }

    public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
    {
      V2DBoundingBox ret = this.GetBoundingBox(viewMan, viewMap);
      return ret;
    }

    public override Line2List GetLines()
    {
      // An empty list for a visible object and null otherwise; the faces contribute no lines.
      if (this.Visible || this.DrawSelectedOnly)
      {
        Line2List ret = new Line2List();
        return ret;
      }
      return null;
    }

    /// <summary>
    /// Checks both arguments, then returns null: no base object is created from this view object.
    /// </summary>
    public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
    {
      if (viewMan2D == null)
      {
        throw new BaseArgumentNullException(A.CLL.L(19150));
      }
      if (viewMan2D.ViewManDoc == null)
      {
        throw new BaseNullReferenceException(A.CLL.L(19169));
      }
      return null;
    }

    public override void Draw(ViewMap2D viewMap, System.Drawing.Graphics graphics, V2DObjectDrawingFlags drawingFlags)
    {
      if (this.Visible == false)
      {
        return;
      }
      try
      {
        // Exceptions from DrawInternal are swallowed, so the caller goes on to its next object.
        DrawInternal(viewMap, graphics);
      }
      catch
      {
      }
    }

    protected virtual void DrawInternal(ViewMap2D viewMap, System.Drawing.Graphics graphics)
    {
      var mma = faceGroup.L.ParentDetail.DataMacroMesh;

      Vector2 vvert2D = new Vector2();

      using (SolidBrush brush = new SolidBrush(color))
      foreach (var srfc in faceGroup.L)
      {
        // Surfaces with fewer than three indices cannot form a polygon and are skipped.
        if (srfc.indexList.Length >= 3)
        {
          var nds = new System.Drawing.Point[srfc.indexList.Length];
          for (int j = 0; j < srfc.indexList.Length; j++)
          {
            // Cloned before transforming so the mesh's stored coordinates stay unchanged; only x
            // and y of the result are used and z is dropped.
            Vector3 node3D = mma.coords[srfc.indexList[j]].coord.Clone() as Vector3;
            node3D.Transform(this.m4WC_to_C);
            vvert2D.x = node3D.x;
            vvert2D.y = node3D.y;
            nds[j] = viewMap.ViewManCtoDC(vvert2D);
          }
          graphics.FillPolygon(brush, nds);
        }
      }
    }

    public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
    {
    }

    public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance)
    {
      return false;
    }

    public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance)
    {
      return false;
    }

    public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance)
    {
      return false;
    }

    public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance)
    {
      return false;
    }

    public override object Clone()
    {
      return new V2DMeshFaceGroup(this);
    }

    public override void Transform(Matrix4 matrix)
    {
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
    }
  }
}
