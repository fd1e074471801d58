/*
 * Lets an element report whether it is a plot element.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    public interface IPsiTherm3DPlotElement
    {
        bool IsPlotElement { get; }
    }
}
