/*
 * Contract for super elements: super-element and 2D fill properties, boundary polygons, a 2D
 * bounding box, schematic-fill and double-polygon flags, a hole test and the parent PsiDetail
 * element.
 */
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
  public interface ISuperElement
  {
    SuperElementBaseProperties SuperProps { get; }
    Filled2DProperties Props2D { get; }
    Poly2ExList BoundPolys { get; }
    BBox2 GetBBox2D();
    bool TempFillSchematic { get; set; }
    PsiDetailElement ParentObj { get; set; }
    bool IsDoublePoly { get; set; }
    bool IsHole();
  }
}
