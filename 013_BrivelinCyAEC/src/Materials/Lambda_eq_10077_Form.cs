using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyAEC.Materials
{
    /// <summary>
    /// The equivalent thermal conductivity of an unventilated rectangular air cavity after
    /// DIN EN ISO 10077-2: the cavity's width b and depth d (mm, d along the heat flow) come from
    /// the given outline's extents (model units metres); temperature difference dT and mean
    /// temperature Tm (K) can be changed. OK takes the values.
    /// </summary>
    public class Lambda_eq_10077_Form : Form
    {
        /// <summary>The cavity and its result.</summary>
        public class CavityData
        {
            public double b, d, dT, Tm, leq;

            /// <summary>
            /// leq = d (ha + hr): ha = C1/d below a width of 5 mm, else the larger of C1/d and
            /// C2 dT^(1/3); hr = 4 sigma Tm^3 / (1/e1 + 1/e2 - 2 + 2 / (1 + sqrt(1 + d^2/b^2) - d/b)),
            /// emissivities 0.9.
            /// </summary>
            public void Compute()
            {
                const double C1 = 0.025, C2 = 0.73, sigma = 5.67e-8, e = 0.9;
                double dm = d / 1000.0, bm = b / 1000.0;
                if (dm <= 0 || bm <= 0) { leq = 0; return; }
                double ha = C1 / dm;
                if (b >= 5.0) ha = Math.Max(ha, C2 * Math.Pow(Math.Max(dT, 0), 1.0 / 3.0));
                double r = dm / bm;
                double hr = 4 * sigma * Tm * Tm * Tm / (1 / e + 1 / e - 2 + 2 / (1 + Math.Sqrt(1 + r * r) - r));
                leq = dm * (ha + hr);
            }
        }

        private readonly CavityData data = new CavityData();
        private readonly TextBox[] boxes = new TextBox[4];
        private readonly Label result = new Label();

        public Lambda_eq_10077_Form(Poly2 cavity)
        {
            if (cavity != null && cavity.PointCount > 2)
            {
                BBox2 box = cavity.GetBBox();
                data.b = (box.max.x - box.min.x) * 1000.0;
                data.d = (box.max.y - box.min.y) * 1000.0;
            }
            Text = "DIN EN ISO 10077-2";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ClientSize = new Size(260, 200);
            string[] names = { "b [mm]", "d [mm]", "dT [K]", "Tm [K]" };
            for (int i = 0; i < 4; i++)
            {
                Controls.Add(new Label { Text = names[i], Location = new Point(10, 12 + 28 * i), Size = new Size(80, 20) });
                boxes[i] = new TextBox { Location = new Point(100, 10 + 28 * i), Size = new Size(140, 20) };
                boxes[i].TextChanged += delegate { ReadBoxes(); };
                Controls.Add(boxes[i]);
            }
            result.Location = new Point(10, 124);
            result.Size = new Size(240, 20);
            Controls.Add(result);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(90, 160) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(175, 160) };
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public CavityData Data { get { return data; } }

        protected override void OnLoad(EventArgs e)
        {
            double[] values = { data.b, data.d, data.dT, data.Tm };
            for (int i = 0; i < 4; i++)
                boxes[i].Text = values[i].ToString(CultureInfo.CurrentCulture);
            ReadBoxes();
            base.OnLoad(e);
        }

        private void ReadBoxes()
        {
            double v;
            if (double.TryParse(boxes[0].Text, NumberStyles.Float, CultureInfo.CurrentCulture, out v)) data.b = v;
            if (double.TryParse(boxes[1].Text, NumberStyles.Float, CultureInfo.CurrentCulture, out v)) data.d = v;
            if (double.TryParse(boxes[2].Text, NumberStyles.Float, CultureInfo.CurrentCulture, out v)) data.dT = v;
            if (double.TryParse(boxes[3].Text, NumberStyles.Float, CultureInfo.CurrentCulture, out v)) data.Tm = v;
            data.Compute();
            result.Text = "leq = " + data.leq.ToString("0.0000", CultureInfo.CurrentCulture) + " W/(mK)";
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            ReadBoxes();
            base.OnFormClosing(e);
        }
    }
}
