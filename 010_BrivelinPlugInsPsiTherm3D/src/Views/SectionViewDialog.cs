using Brivelin.CyCore;
using Brivelin.CyCore.Tools;

namespace Brivelin.PlugIns.PsiTherm3D.Views
{
    /// <summary>
    /// Starts the three-point section of a view: the section view tool picks the cut line's two
    /// points and the depth point, then makes the section view.
    /// </summary>
    internal static class SectionViewDialog
    {
        internal static void ShowForView(IView view)
        {
            if (view == null || view.Document == null)
                return;
            SectionViewTool3D tool = new SectionViewTool3D(
                view.Document, view.ActiveFoil,
                ResourceHelper.GetString("PsiTherm3D.TypeName3DPsiSectionView"), null,
                Tool.ExclusiveMode.StayOn, ToolPolygon.PolyType.PolygonOpen);
            view.Document.ToolStack.Push(tool, true);
        }
    }
}
