/*
 * Records, for one mesh element, the node indices to insert on chosen edges, then subdivides the
 * element along those edges. MeshEdge and EdgeIntersectsBox test an edge against a box with a
 * small tolerance. EdgeSplit holds the nodes to insert on one edge. ElementRefinement gathers
 * EdgeSplits through GetOrAddEdgeSplit, and Refine then applies them in the order they were added.
 * Each split goes to the first current piece that still has that edge.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath;
using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D.Refinement
{
  class MeshEdge
  {
    public MacroFemEle Element = null;
    public int StartNode = -1;
    public int EndNode = -1;

    public MeshEdge(int ia, int ib, MacroFemEle fe)
    {
      StartNode = ia;
      EndNode = ib;
      Element = fe;
    }
    /// <summary>
    /// Compares the edge's own bounding box with bbox, padded by 0.001. It rejects only if both
    /// ends lie beyond the same face, so a diagonal edge can pass without touching the box.
    /// Example: ends at x=0 and x=1 with min.x=1.0005 give 1 &lt; 0.9995, which is false, so there
    /// is no rejection on that face.
    /// </summary>
    public bool IntersectsBox(MacroMesh mesh, BBox3 bbox)
    {
      Vector3 vector3 = mesh . coords [StartNode] . coord;
      Vector3 vector4 = mesh . coords [EndNode] . coord;
      if (Math.Max(vector3 . x , vector4 . x) < bbox . min . x - 0.001)
      {
        return false;
      }
      if (Math.Max(vector3 . y , vector4 . y) < bbox . min . y - 0.001)
      {
        return false;
      }
      if (Math.Max(vector3 . z , vector4 . z) < bbox . min . z - 0.001)
      {
        return false;
      }
      if (Math.Min(vector3 . x , vector4 . x) > bbox . max . x + 0.001)
      {
        return false;
      }
      if (Math.Min(vector3 . y , vector4 . y) > bbox . max . y + 0.001)
      {
        return false;
      }
      if (Math.Min(vector3 . z , vector4 . z) > bbox . max . z + 0.001)
      {
        return false;
      }
      return true;
    }
    /// <summary>
    /// Same test as IntersectsBox, but it takes node indices directly, so no MeshEdge object is
    /// needed.
    /// </summary>
    public static bool EdgeIntersectsBox(MacroMesh mesh, int ia, int ib, BBox3 bbox)
    {
      Vector3 vector3 = mesh . coords [ia] . coord;
      Vector3 vector4 = mesh . coords [ib] . coord;
      if (Math.Max(vector3 . x , vector4 . x) < bbox . min . x - 0.001)
      {
        return false;
      }
      if (Math.Max(vector3 . y , vector4 . y) < bbox . min . y - 0.001)
      {
        return false;
      }
      if (Math.Max(vector3 . z , vector4 . z) < bbox . min . z - 0.001)
      {
        return false;
      }
      if (Math.Min(vector3 . x , vector4 . x) > bbox . max . x + 0.001)
      {
        return false;
      }
      if (Math.Min(vector3 . y , vector4 . y) > bbox . max . y + 0.001)
      {
        return false;
      }
      if (Math.Min(vector3 . z , vector4 . z) > bbox . max . z + 0.001)
      {
        return false;
      }
      return true;
    }
  }
  class EdgeSplit
  {
    public int StartNode = -1;
    public int EndNode = -1;
    /// <summary>
    /// Node indices to insert on this edge. Refine passes them unchanged to the element's own
    /// Refine.
    /// </summary>
    public List<int> SplitNodes = new List<int>();
    public EdgeSplit(int ia, int ib)
    {
      StartNode = ia;
      EndNode = ib;
    }
  }
  class ElementRefinement
  {
    public MacroFemEle Element;
    public MeshSuperElement SuperElement;
    List<EdgeSplit> edgeSplits;
    public ElementRefinement(MacroFemEle mfe, MeshSuperElement mcp)
    {
      Element = mfe;
      SuperElement = mcp;
      edgeSplits = new List<EdgeSplit>();
    }
    internal List<EdgeSplit> EdgeSplits
    {
      get
      {
        return edgeSplits;
      }
    }
    /// <summary>
    /// Matches either orientation, so (3,7) finds a split stored as (7,3). The search is linear in
    /// the number of splits.
    /// </summary>
    public EdgeSplit FindEdgeSplit(int ia, int ib)
    {
      foreach (EdgeSplit ed in edgeSplits)
      {
        if ((ed.StartNode == ia
          && ed.EndNode == ib)
          ||
          (ed.EndNode == ia
          && ed.StartNode == ib))
        {
          return ed;
        }
      }
      return null;
    }
    /// <summary>
    /// Keeps at most one EdgeSplit per unordered node pair, so callers can add nodes to the same
    /// list repeatedly.
    /// </summary>
    public EdgeSplit GetOrAddEdgeSplit(int ia, int ib)
    {
      EdgeSplit ed = this.FindEdgeSplit(ia, ib);
      if (ed == null)
      {
        ed = new EdgeSplit(ia, ib);
        edgeSplits.Add(ed);
        return ed;
      }
      return ed;
    }
    private MacroFemEle FindElementWithEdge(int ia, int ib, List<MacroFemEle> elements)
    {
      foreach (MacroFemEle mfe in elements)
      {
        foreach (MacroSolidSurface mss in mfe.GetFaces())
        {
          // The modulo wraps the last vertex back to the first, so the closing side of each face
          // is also checked. For a 3-node face, i=2 pairs with 0.
          for (int i = 0; i < mss.indexList.Length; i++)
          {
            int next = (i + 1) % mss.indexList.Length;
            if ((ia == mss . indexList [i]
              && ib == mss . indexList [next])
              ||
              (ia == mss . indexList [next]
              && ib == mss . indexList [i]))
            {
              return mfe;
            }
          }
        }
      }
      return null;
    }
    /// <summary>
    /// The foreach casts each MacroBaseEle to MacroFemEle.
    /// </summary>
    internal static MacroFemEle FindElementWithEdge(int ia, int ib, List<MacroBaseEle> elements)
    {
      foreach (MacroFemEle mfe in elements)
      {
        foreach (MacroSolidSurface mss in mfe.GetFaces())
        {
          for (int i = 0; i < mss.indexList.Length; i++)
          {
            int next = (i + 1) % mss.indexList.Length;
            if ((ia == mss . indexList [i]
              && ib == mss . indexList [next])
              ||
              (ia == mss . indexList [next]
              && ib == mss . indexList [i]))
            {
              return mfe;
            }
          }
        }
      }
      return null;
    }
    public List<MacroFemEle> CutToTetrahedra()
    {
      try
      {
        // Only MacroPrism8 is cut. Any other type, or any exception, yields null.
        if (Element as MacroPrism8 != null)
        {
          return (Element as MacroPrism8).CutUpToTetraeder();
        }
        return null;
      }
      catch
      {
        return null;
      }
    }
    public List<MacroFemEle> Refine()
    {
      try
      {
        List<MacroFemEle> elements = new List<MacroFemEle>();
        elements . Add(Element);
        // The list starts with the original element and grows with new pieces. Each split goes to
        // the first element holding its edge.
        foreach (EdgeSplit ed in edgeSplits)
        {
          MacroFemEle mfe = this.FindElementWithEdge(ed.StartNode, ed.EndNode, elements);
          if (mfe != null)
          {
            List<MacroFemEle> mfes = mfe.Refine(ed.StartNode, ed.EndNode, ed.SplitNodes);
            if (mfes != null)
            {
              // Each returned piece is cast to MacroTetraeder, and duplicates are skipped.
              foreach (MacroTetraeder m4 in mfes)
              {
                if (!elements.Contains(m4))
                {
                  elements . Add(m4);
                }
              }
            }
          }
        }
        // Dropping index 0 removes the original element. If no split applied, the result is empty
        // rather than null; null means an exception occurred.
        elements . RemoveAt(0);
        return elements;
      }
      catch
      {
        return null;
      }
    }
  }
}
