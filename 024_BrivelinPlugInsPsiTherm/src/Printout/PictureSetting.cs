namespace Brivelin.PlugIns.PsiTherm.Printout
{
    /// <summary>
    /// The pictures of a detail the printout and its picture settings name: none, the layout, the
    /// thermal mesh, the measured drawing, the psi results, the heat flow and the results.
    /// </summary>
    internal class PictureSetting
    {
        internal enum BitmapType
        {
            None,
            Layout,
            ThermalMesh,
            Measure,
            PsiResults,
            HeatFlow,
            Results
        }
    }
}
