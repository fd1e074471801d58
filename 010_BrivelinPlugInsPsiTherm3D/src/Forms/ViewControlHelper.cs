using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Extra;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
    /// <summary>
    /// Steps on the views of a detail that the protocol asks for.
    /// </summary>
    internal static class ViewControlHelper
    {
        /// <summary>
        /// Calculates the heat flow of the active detail from the view it is shown in and, when the
        /// detail is calculated, opens its perspective (temperature) view.
        /// </summary>
        internal static void CalculateAndShowTView(IView view)
        {
            if (view == null)
                return;
            PsiTherm3D.CalculateHeatFlow(view, false);
            PsiDetail3DElement detail = PsiTherm3D.GetActivePsiDetail3DElement();
            if (detail != null && detail.IsCalculated())
                ExtraPerspective.BuildPerspectiveOLD(view);
        }
    }
}
