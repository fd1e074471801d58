using Brivelin.Glaserdiagramm;
using Xunit;

namespace Brivelin.PlugIns.PsiTherm.Tests
{
    /// <summary>The Glaser diagram of the U-value section page (DIN 4108-3 climate, as the page sets it).</summary>
    public class GlaserDiagramTests
    {
        private static GlaserControl Section()
        {
            var g = new GlaserControl();
            g.Clear();
            g.Dunst_Dauer = 2160; g.Dunst_Feucht_Aussen = 70; g.Dunst_Feucht_Innen = 70;
            g.Dunst_Temp_Aussen = 12; g.Dunst_Temp_Innen = 12; g.Dunst_Temp_Dach = 20; g.Dunst_Temp_Dach_Ja = 0;
            g.Tau_Dauer = 1440; g.Tau_Feucht_Aussen = 80; g.Tau_Feucht_Innen = 50;
            g.Tau_Temp_Aussen = -10; g.Tau_Temp_Innen = 20;
            g.RSI = 0.25f; g.RSE = 0.04f;
            return g;
        }

        [Fact]
        public void InsulationInsideATightLayerCondensesAtTheirBoundary()
        {
            using (var g = Section())
            {
                // 10 cm insulation (lambda 0.04, mu 1) inside 2 cm of lambda 0.2, mu 100.
                g.Add(1, "Insulation", 30f, 0.10f, 0.04f, 1f, 1f, 0);
                g.Add(2, "Board", 600f, 0.02f, 0.2f, 100f, 100f, 0);
                g.Aktualisieren();
                // By hand: R = 2.89, boundary at -8.55 °C, ps 294.9 Pa; pi 1168.5, pe 207.5 Pa;
                // mT = 1440 ((1168.5 - 294.9) / (1.5e6 * 0.1) - (294.9 - 207.5) / (1.5e6 * 2.0)) = 8.34 kg/m².
                Assert.Equal(8.344, g.Tauwasser, 2);
                // Evaporation at 12 °C, 70 %: 2160 (ps - pv) (1 / Z_i + 1 / Z_e) = 6.36 kg/m².
                Assert.Equal(6.359, g.Verdunstung, 2);
            }
        }

        [Fact]
        public void TightLayerInsideLeavesTheWallDry()
        {
            using (var g = Section())
            {
                g.Add(1, "Board", 600f, 0.02f, 0.2f, 100f, 100f, 0);
                g.Add(2, "Insulation", 30f, 0.10f, 0.04f, 1f, 1f, 0);
                g.Aktualisieren();
                Assert.Equal(0f, g.Tauwasser);
                Assert.Equal(0f, g.Verdunstung);
            }
        }
    }
}
