/*
 * Computes and draws a Glaser diagram for a stack of layers added inside first. Callers set the
 * climate and surface-resistance properties, add layers with Add, then call Aktualisieren, which
 * runs Berechnen to refill the shared arrays sd, ps and p and the planes list, and then
 * invalidates so that OnPaint draws from them. Add does not recompute, so new layers show only
 * after the next Aktualisieren or Clear.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Windows.Forms;

namespace Brivelin.Glaserdiagramm
{
    /// <summary>
    /// Glaser diagram of a layered section (DIN 4108-3): temperatures through the layers from the
    /// thermal resistances, saturation pressure at each layer boundary, the vapour pressure as the
    /// tightest line from inside to outside below the saturation pressure over the diffusion-equivalent
    /// air layer thickness sd = mu d (the larger mu of each layer). Boundaries where the line touches the
    /// saturation pressure are condensation planes; Tauwasser is the condensate of the thaw period and
    /// Verdunstung what the evaporation period can dry out, both in kg/m². Thickness in metres,
    /// temperatures in °C, humidities in per cent, durations in hours.
    /// </summary>
    public class GlaserControl : UserControl
    {
        private class Layer
        {
            internal string Name;
            internal float Thickness, Lambda, Mu;
        }

        private readonly List<Layer> layers = new List<Layer>();
        /// <summary>
        /// One entry per layer boundary: index 0 is the inside surface and index n the outside
        /// surface. sd is cumulative from the inside.
        /// </summary>
        private double[] sd = new double[0], ps = new double[0], p = new double[0];
        /// <summary>
        /// Boundary indices where the vapour line touches the saturation pressure, in order from
        /// inside to outside.
        /// </summary>
        private readonly List<int> planes = new List<int>();

        public GlaserControl()
        {
            DoubleBuffered = true;
        }

        public string Bauvorhaben { get; set; }
        public string Buerozeile { get; set; }
        public string DatenPfad { get; set; }
        public string Typ { get; set; }
        public string Schichtbereich { get; set; }
        public float Beschriftung { get; set; }
        public float Beschriftung_Werte { get; set; }
        public float Grafik_Qualitaet { get; set; }
        public float Legende { get; set; }
        public float Prozent { get; set; }
        public float Skalentyp { get; set; }
        public float Sprache { get; set; }
        public float RSI { get; set; }
        public float RSE { get; set; }
        public float Tau_Dauer { get; set; }
        public float Tau_Temp_Innen { get; set; }
        public float Tau_Temp_Aussen { get; set; }
        public float Tau_Feucht_Innen { get; set; }
        public float Tau_Feucht_Aussen { get; set; }
        public float Dunst_Dauer { get; set; }
        public float Dunst_Temp_Innen { get; set; }
        public float Dunst_Temp_Aussen { get; set; }
        public float Dunst_Temp_Dach { get; set; }
        public float Dunst_Temp_Dach_Ja { get; set; }
        public float Dunst_Feucht_Innen { get; set; }
        public float Dunst_Feucht_Aussen { get; set; }

        /// <summary>Condensate of the thaw period in kg/m² (0 without condensation).</summary>
        public float Tauwasser { get; private set; }

        /// <summary>Water the evaporation period can dry out in kg/m².</summary>
        public float Verdunstung { get; private set; }

        public void Clear()
        {
            layers.Clear();
            // Recomputing here shrinks the arrays to one entry and zeroes Tauwasser and
            // Verdunstung.
            Aktualisieren();
        }

        /// <summary>Adds a layer, inside first; density and kind do not enter the diagram.</summary>
        public void Add(int nr, string name, float rohdichte, float dicke, float lambda, float muMin, float muMax, int art)
        {
            // Only the larger mu is kept; nr, rohdichte and art are dropped.
            layers.Add(new Layer { Name = name, Thickness = dicke, Lambda = lambda, Mu = Math.Max(muMin, muMax) });
        }

        /// <summary>Saturation pressure in Pa at a temperature in °C (DIN 4108-3, over water and over ice).</summary>
        private static double Saettigungsdruck(double theta)
        {
            // Both branches give 610.5 Pa at 0 °C. At 20 °C the exponent is 17.269·20/257.3 ≈
            // 1.342, so the result is about 2337 Pa.
            return theta >= 0 ? 610.5 * Math.Exp(17.269 * theta / (237.3 + theta)) : 610.5 * Math.Exp(21.875 * theta / (265.5 + theta));
        }

        public void Aktualisieren()
        {
            Berechnen();
            Invalidate();
        }

        private void Berechnen()
        {
            int n = layers.Count;
            sd = new double[n + 1];
            ps = new double[n + 1];
            p = new double[n + 1];
            planes.Clear();
            Tauwasser = Verdunstung = 0f;
            // With no layers, each array holds one zero and both results stay 0.
            if (n == 0) return;

            // The surface resistances count in the total. For example, with RSI 0.13, RSE 0.04 and
            // one layer 0.2 m thick with lambda 0.5, the layer's R is 0.4 and rt is 0.57.
            double rt = RSI + RSE;
            foreach (Layer l in layers) rt += ThermalResistance(l);
            double dT = Tau_Temp_Innen - Tau_Temp_Aussen;
            // The inside surface lies below the inside air by the RSI share of the drop. With 20
            // °C inside and -10 °C outside, that is 20 - 30·0.13/0.57 ≈ 13.16 °C.
            double theta = Tau_Temp_Innen - (rt > 0 ? dT * RSI / rt : 0);
            for (int k = 0; k <= n; k++)
            {
                if (k > 0)
                {
                    // In the example, the next boundary is 13.16 - 30·0.4/0.57 ≈ -7.89 °C, which
                    // matches the outside air plus the RSE share.
                    theta -= rt > 0 ? dT * ThermalResistance(layers[k - 1]) / rt : 0;
                    // A layer with mu 10 and thickness 0.2 adds 2 m to sd.
                    sd[k] = sd[k - 1] + layers[k - 1].Mu * layers[k - 1].Thickness;
                }
                ps[k] = Saettigungsdruck(theta);
            }
            // Partial pressures come from the air temperatures, not the surface temperatures.
            double pi = Tau_Feucht_Innen / 100.0 * Saettigungsdruck(Tau_Temp_Innen);
            double pe = Tau_Feucht_Aussen / 100.0 * Saettigungsdruck(Tau_Temp_Aussen);

            // the tightest line from (0, pi) to (sd, pe) that stays on or below the saturation pressure
            int from = 0;
            double yFrom = pi;
            // Each pass takes the boundary reached with the lowest slope from the current point,
            // which gives the lower hull under ps. Because the comparison is strict, a tie keeps
            // the outside point. Next always exceeds from, so the loop ends.
            while (true)
            {
                int next = n;
                double yNext = pe, best = Slope(sd[from], yFrom, sd[n], pe);
                for (int k = from + 1; k < n; k++)
                {
                    double s = Slope(sd[from], yFrom, sd[k], ps[k]);
                    if (s < best) { best = s; next = k; yNext = ps[k]; }
                }
                for (int k = from; k <= next; k++)
                    p[k] = sd[next] > sd[from] ? yFrom + (yNext - yFrom) * (sd[k] - sd[from]) / (sd[next] - sd[from]) : yFrom;
                // Sets the end point exactly, with no rounding from the interpolation.
                p[next] = yNext;
                if (next == n) break;
                planes.Add(next);
                from = next;
                yFrom = yNext;
            }
            if (planes.Count == 0) return;

            // Only the first and last planes enter the amounts. The factor 1.5e6 turns sd into a
            // diffusion resistance.
            int c1 = planes[0], c2 = planes[planes.Count - 1];
            double z1 = 1.5e6 * sd[c1], z2 = 1.5e6 * (sd[n] - sd[c2]);
            double gIn = z1 > 0 ? (pi - ps[c1]) / z1 : 0, gOut = z2 > 0 ? (ps[c2] - pe) / z2 : 0;
            // Hourly inflow minus outflow times Tau_Dauer gives kg/m². A negative balance is
            // clamped to 0.
            Tauwasser = (float)Math.Max(0, Tau_Dauer * (gIn - gOut));

            // A nonzero Dunst_Temp_Dach_Ja selects the roof temperature as the plane temperature
            // for the evaporation period.
            double thetaC = Dunst_Temp_Dach_Ja != 0 ? Dunst_Temp_Dach : Dunst_Temp_Innen;
            double psC = Saettigungsdruck(thetaC);
            double pvi = Dunst_Feucht_Innen / 100.0 * Saettigungsdruck(Dunst_Temp_Innen);
            double pve = Dunst_Feucht_Aussen / 100.0 * Saettigungsdruck(Dunst_Temp_Aussen);
            // The planes dry toward both sides, each over its own resistance. A plane at the
            // inside surface or outside surface contributes nothing on that side.
            double gV = (z1 > 0 ? (psC - pvi) / z1 : 0) + (z2 > 0 ? (psC - pve) / z2 : 0);
            Verdunstung = (float)Math.Max(0, Dunst_Dauer * gV);
        }

        private static double ThermalResistance(Layer l)
        {
            // A layer with a lambda of zero or below adds no thermal resistance.
            return l.Lambda > 0 ? l.Thickness / l.Lambda : 0;
        }

        private static double Slope(double x0, double y0, double x1, double y1)
        {
            if (x1 - x0 > 1e-12) return (y1 - y0) / (x1 - x0);
            // Equal sd counts as a vertical step, so a boundary with the same sd but lower ps wins
            // at once.
            return y1 < y0 ? double.NegativeInfinity : double.PositiveInfinity;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            if (Grafik_Qualitaet > 0) g.SmoothingMode = SmoothingMode.AntiAlias;
            int n = layers.Count;
            // Header rows are reserved only when a header text is set.
            int top = Bauvorhaben != null || Buerozeile != null ? 2 * Font.Height + 8 : 8;
            // Leaves a 40 px left margin and two text rows below the plot for names and the
            // legend.
            Rectangle area = new Rectangle(40, top, Math.Max(1, Width - 60), Math.Max(1, Height - top - 2 * Font.Height - 16));
            if (Bauvorhaben != null) g.DrawString(Bauvorhaben, Font, Brushes.Black, 4, 4);
            if (Buerozeile != null) g.DrawString(Buerozeile, Font, Brushes.Black, 4, 4 + Font.Height);
            g.DrawRectangle(Pens.Gray, area);
            if (n == 0) return;

            // The x-axis is scaled by sd, so layers with no sd get no width. A max of at least 1
            // prevents division by zero.
            double total = sd[n] > 0 ? sd[n] : 1, max = 1;
            foreach (double v in ps) max = Math.Max(max, v);
            foreach (double v in p) max = Math.Max(max, v);
            // Only X is used; each line computes its own Y.
            Func<int, PointF> at = (k) => new PointF(area.Left + (float)(sd[k] / total * area.Width), 0);
            PointF[] psLine = new PointF[n + 1], pLine = new PointF[n + 1];
            for (int k = 0; k <= n; k++)
            {
                float x = at(k).X;
                psLine[k] = new PointF(x, area.Bottom - (float)(ps[k] / max * area.Height));
                pLine[k] = new PointF(x, area.Bottom - (float)(p[k] / max * area.Height));
                g.DrawLine(Pens.LightGray, x, area.Top, x, area.Bottom);
                if (k < n && Beschriftung != 0)
                    g.DrawString(layers[k].Name ?? "", Font, Brushes.Black, x + 2, area.Bottom + 2);
                if (Beschriftung_Werte != 0)
                    g.DrawString(ps[k].ToString("0", CultureInfo.CurrentCulture), Font, Brushes.Blue, x + 2, psLine[k].Y - Font.Height);
            }
            using (Pen blue = new Pen(Color.Blue, 2f)) g.DrawLines(blue, psLine);
            using (Pen red = new Pen(Color.Red, 2f)) g.DrawLines(red, pLine);
            // Condensation planes are marked on the saturation line.
            foreach (int c in planes) g.FillEllipse(Brushes.Red, psLine[c].X - 4, psLine[c].Y - 4, 8, 8);
            // mT is Tauwasser and mV is Verdunstung.
            if (Legende != 0)
                g.DrawString(string.Format(CultureInfo.CurrentCulture, "ps / p [Pa]   mT = {0:0.000} kg/m²   mV = {1:0.000} kg/m²", Tauwasser, Verdunstung),
                    Font, Brushes.Black, 4, area.Bottom + Font.Height + 4);
        }
    }
}
