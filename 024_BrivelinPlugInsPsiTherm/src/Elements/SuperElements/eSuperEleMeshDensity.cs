/*
 * Four mesh density levels for super elements, numbered 0 to 3.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
  public enum eSuperEleMeshDensity
  {
    veryTenuous = 0,
    tenuous = 1,
    middle = 2,
    gross = 3,
  }
}
