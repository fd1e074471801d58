/*
 * Contract for tools that give their cross-section as a 3D polygon.
 */
using Brivelin.CyMath.Geo3D;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
  public interface IToolCrossSection
  {
    Poly3 GetCrossSectionPoly();
  }
}
