// stand-in: the CAD import library's viewer control: a tool strip to open a drawing, the drawing fitted into the
// panel, a status line with the file name.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using CADImport.Literals;

namespace CADImport.CADImportControls
{
    public class CADViewerControl : UserControl
    {
        private readonly ToolStrip tools = new ToolStrip();
        private readonly StatusStrip status = new StatusStrip();
        private readonly ToolStripStatusLabel statusLabel = new ToolStripStatusLabel();
        private readonly Panel canvas = new Panel();
        private CADImage image;
        private string inFileName = "";

        public CADViewerControl()
        {
            tools.Items.Add(new ToolStripButton("Open...", null, delegate { OpenFile(); }));
            status.Items.Add(statusLabel);
            canvas.Dock = DockStyle.Fill;
            canvas.BackColor = Color.White;
            canvas.Paint += Canvas_Paint;
            canvas.Resize += delegate { canvas.Invalidate(); };
            Controls.Add(canvas);
            Controls.Add(tools);
            Controls.Add(status);
            tools.Dock = DockStyle.Top;
            status.Dock = DockStyle.Bottom;
        }

        public CADImage Image
        {
            get { return image; }
            set { image = value; canvas.Invalidate(); }
        }

        public string InFileName
        {
            get { return inFileName; }
            set { inFileName = value ?? ""; statusLabel.Text = inFileName; }
        }

        public string OutFileName { get; set; }
        public bool ColorDraw { get; set; } = true;
        public bool TextVisible { get; set; } = true;
        /// <summary>
        /// Nothing in this stub reads ShowLineWeight or the panel flags after it, so setting them
        /// changes nothing on screen, unlike the library's control, which draws line weights and
        /// shows or hides its entity tree, property grid and layouts panels by these flags.
        /// </summary>
        public bool ShowLineWeight { get; set; }
        public bool DimensionVisible { get; set; }
        public bool EntityPropertyGridVisible { get; set; }
        public bool EntityTreeVisible { get; set; }
        public bool LayoutsPanelVisible { get; set; }
        public bool PropertyEntityPanelVisible { get; set; }
        public float ImageScale { get; set; } = 1f;
        public float ImagePreviousScale { get; set; } = 1f;
        public float LeftImagePosition { get; set; }
        public float TopImagePosition { get; set; }
        public PointF Position { get; set; }
        public PointF PreviousPosition { get; set; }
        public SizeF VisibleAreaSize { get; set; }
        public bool ToolsPanelVisible { get { return tools.Visible; } set { tools.Visible = value; } }
        public bool StatusBarPanelVisible { get { return status.Visible; } set { status.Visible = value; } }

        /// <summary>Loads the drawing; a file the library can't read leaves the viewer empty and says why.</summary>
        public void LoadFile(string fileName)
        {
            try
            {
                CADImage loaded = new CADImage();
                loaded.LoadFromFile(fileName);
                loaded.TextVisible = TextVisible;
                Image = loaded;
                InFileName = fileName;
            }
            catch (Exception ex)
            {
                Image = null;
                InFileName = "";
                MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void OpenFile()
        {
            using (OpenFileDialog dlg = new OpenFileDialog { Filter = Messages.OpenFilter })
            {
                if (dlg.ShowDialog(this) == DialogResult.OK) LoadFile(dlg.FileName);
            }
        }

        private void Canvas_Paint(object sender, PaintEventArgs e)
        {
            if (image == null) return;
            DRect ext = image.PureExtents;
            double w = Math.Max(ext.Width, 1e-9), h = Math.Max(ext.Height, 1e-9);
            double scale = Math.Min((canvas.ClientSize.Width - 20) / w, (canvas.ClientSize.Height - 20) / h) * ImageScale;
            if (scale <= 0) return;
            double ox = (canvas.ClientSize.Width - w * scale) / 2 + LeftImagePosition, oy = (canvas.ClientSize.Height + h * scale) / 2 + TopImagePosition;
            Graphics g = e.Graphics;
            CADIterate it = new CADIterate();
            image.Converter.AutoInsert = true;
            image.Converter.Iterate(delegate (CADEntity ent)
            {
                CADLayer layer = CADConst.EntLayer(ent, it.insert);
                if (!ent.Visibility || (layer != null && (!layer.Visible || layer.Frozen))) return true;
                Color c = ColorDraw ? CADConst.EntColor(ent, it.insert) : Color.Black;
                if (c.R > 240 && c.G > 240 && c.B > 240) c = Color.Black;
                List<PointF> pts = new List<PointF>();
                foreach (DPoint p in ent.Outline())
                {
                    DPoint q = it.matrix.PtXMat(p);
                    pts.Add(new PointF((float)(ox + (q.X - ext.left) * scale), (float)(oy - (q.Y - ext.bottom) * scale)));
                }
                CADText text = ent as CADText;
                if (text != null)
                {
                    if (TextVisible && image.TextVisible) DrawText(g, text, pts, c, scale);
                    return true;
                }
                if (pts.Count > 1)
                {
                    using (Pen pen = new Pen(c)) g.DrawLines(pen, pts.ToArray());
                }
                CADPolyLine poly = ent as CADPolyLine;
                if (poly != null && poly.IsMeshMClosed && pts.Count > 2)
                {
                    using (Pen pen = new Pen(c)) g.DrawLine(pen, pts[pts.Count - 1], pts[0]);
                }
                return true;
            }, null, it);
        }

        private void DrawText(Graphics g, CADText text, List<PointF> box, Color c, double scale)
        {
            float size = (float)(text.Height * scale / 0.7);
            if (size < 1f || size > 2000f) return;
            try
            {
                using (Font font = new Font(text.FontName, size, text.TextStyle, GraphicsUnit.Pixel))
                using (Brush brush = new SolidBrush(c))
                {
                    // Text is drawn upright at the first corner of its box and its Rotation is
                    // ignored, unlike the library, which turns each text by its rotation angle.
                    g.DrawString(text.Text, font, brush, box[0], StringFormat.GenericTypographic);
                }
            }
            catch (ArgumentException)
            {
            }
        }
    }
}
