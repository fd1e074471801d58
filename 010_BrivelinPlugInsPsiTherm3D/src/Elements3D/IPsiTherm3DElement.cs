/*
 * Lets an element report whether it belongs to PsiTherm.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    public interface IPsiTherm3DElement
    {
        bool IsPartOfPsiTherm { get; }
    }
}
