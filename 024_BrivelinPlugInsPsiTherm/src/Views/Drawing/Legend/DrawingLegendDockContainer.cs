using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm.Views.Drawing.Legend
{
    /// <summary>
    /// The control a drawing legend's controls sit in; it holds the legend's data, which
    /// DrawingLegend_Data.Get_Legenden_Daten_By_Boss finds by walking up the parents.
    /// </summary>
    internal class DrawingLegendDockContainer : UserControl
    {
        internal DrawingLegend_Data Dataholder { get; set; }
    }
}
