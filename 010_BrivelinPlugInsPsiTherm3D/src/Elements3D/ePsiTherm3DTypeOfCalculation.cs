/*
 * Distinguishes two kinds of calculation: psiValue and fValue.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    public enum ePsiTherm3DTypeOfCalculation { psiValue, fValue }
}
