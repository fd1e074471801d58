/*
 * Contract for 2D view elements that report whether they belong to PsiTherm.
 */
namespace Brivelin.PlugIns.PsiTherm.V2D
{
  public interface IV2DPsiThermElement
  {
    bool IsPartOfPsiTherm { get; }
  }
}
