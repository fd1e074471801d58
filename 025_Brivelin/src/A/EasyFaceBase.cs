using System;

using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.EasyPreview;
using A;

namespace A 
{
  /// <summary>
  /// IVisuFace.
  /// </summary>
  /// <remarks>
  /// Polygon face drawn with its outline edges.
  /// </remarks>
  class EasyFaceBase : EasyPreview2.EasyGeometry, IVisuFace
  {
    /// <summary>
    /// Visualization polygon.
    /// </summary>
    public Poly3Ex Polygon = new Poly3Ex();

    /// <summary>
    /// Default constructor.
    /// </summary>
    public EasyFaceBase()
    {
    }

    /// <summary>
    /// Add contour to visualization data.
    /// </summary>
    /// <param name="con">Contour to add.</param>
    public void AddContur(Poly3 con)
    {
      // Stores a clone, so later changes to the caller's contour do not alter this face.
      Polygon.AddContour((con.Clone()) as Poly3);
    }

    /// <summary>
    /// Put face in geometry node.
    /// </summary>
    /// <param name="materials">Material list.</param>
    /// <param name="nodes">Node list.</param>
    /// <param name="index">Index of actual node.</param>
    public override void FillNode(Brivelin.MeltaBex.Collections.IMaterialList materials, IGeometryNode[] nodes, int index)
    {
      base.FillNode(materials, nodes, index);

      // The stored polygon is left untouched; only a clone is transformed when mTransformation is set, so
      // repeated calls do not compound the transform.
      Poly3Ex l = Polygon;
      if(mTransformation != null)
      {
        l = Polygon.Clone() as Poly3Ex;
        l.Transform(mTransformation);
      }
      // Edges are built from the same transformed polygon so the outline lines up with the filled
      // face.
      nodes[index].AddPolygon(l);
      if(l.ContourCount > 0)
      {
        IGeometryNode node = nodes[index];
        foreach(Poly3 p3 in l.Contours)
        {
          foreach(Line3 line3 in p3.GetEdges())
          {
            ColoredLine3 cl = new ColoredLine3();
            // Each edge takes the node material's base colour when it is built; later changes to
            // the material do not recolour edges already added.
            cl.Color = new Color4(node.Material.BaseColor.r, node.Material.BaseColor.g, node.Material.BaseColor.b);
            cl.Line.p1 = line3.p1;
            cl.Line.p2 = line3.p2;
            // Endless is false so each edge is drawn as a finite segment from p1 to p2.
            cl.Endless = false;
            cl.ParentNode = node;
            node.Lines3D.Add(cl);
          }
        }
      }
    }

    /// <summary>
    /// Name.
    /// </summary>
    public override string Name
    {
      get 
      {
        return mName;
      }
      set 
      {
        mName = value;
      }
    }

    /// <summary>
    /// Material.
    /// </summary>
    public override IVisuMaterial Material
    {
      get 
      {
        return mMaterial;
      }
      set 
      {
        mMaterial = value as EasyPreview2.EasyMaterial;
      }
    }

  } //class EasyFaceBase
}
