/*
 * Contract for elements that report PsiTherm membership and whether recalculation is needed.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements
{
  public interface IPsiThermElement
  {
    bool IsPartOfPsiTherm { get; }
    bool NewCalculationIsNecessary { get; }
  }
}
