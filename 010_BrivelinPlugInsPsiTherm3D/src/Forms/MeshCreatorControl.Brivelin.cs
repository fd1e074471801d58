using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{

    /// <summary>
    /// Control for viewing mesh
    /// </summary>	
    public class MeshCreatorControl : Form
    {
        #region private

        private const string DescriptionRefresh = "Refresh";
        private const string DescriptionListRefresh = "ListRefresh";
        private const string DescriptionMessage = "Message";

        private MeshPlotManager m_PlotManager;
        private Bitmap m_Bitmap;
        private PsiDetail3DElement m_Element;
        private BackgroundWorker m_Worker;
        internal static int s_PaintCount;
        internal static int s_RefreshCount;

        private IContainer components;
        private PictureBox m_PictureBox;
        private System.Windows.Forms.Timer timer1;
        private ListBox m_lbMessages;
        private Infragistics.Win.Misc.UltraButton m_btnCancel;
        private Infragistics.Win.Misc.UltraButton m_btnClose;

        private Matrix34 m_ViewMat = new Matrix34(Matrix34.identityMatrix);
        private Poly3ExList m_SuperElementBuffer = new Poly3ExList();

        #endregion

        public MeshCreatorControl()
        {
            InitializeComponent();
            m_lbMessages.ScrollAlwaysVisible = false;
        }

        internal MeshCreatorControl(PsiDetail3DElement element) : this()
        {
            m_Element = element;
        }

        public BackgroundWorker Worker
        {
            get { return m_Worker; }
        }

        #region Worker

        private void OnDoWork(object sender, DoWorkEventArgs e)
        {
            bool created = CreateMesh(e);
            e.Result = created;
        }

        private void OnProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            Mesh3DEventArgs args = e.UserState as Mesh3DEventArgs;
            if (args == null)
                return;

            switch (args.description)
            {
                case DescriptionRefresh:
                    m_PictureBox.Refresh();
                    break;
                case DescriptionListRefresh:
                    if (m_lbMessages.Items.Count > 10)
                        m_lbMessages.SelectedIndex = m_lbMessages.Items.Count - 1;
                    m_lbMessages.Refresh();
                    break;
                case DescriptionMessage:
                    Writeln(args.data as string);
                    break;
            }
        }

        private void OnWorkCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
                MessageBox.Show(ResourceHelper.GetString("MeshCreationError") + " " + e.Error.Message);
            else if (e.Cancelled)
                MessageBox.Show(ResourceHelper.GetString("MeshCreationCancelled"));
            else if (e.Result is bool && !(bool)e.Result)
                MessageBox.Show(ResourceHelper.GetString("MeshCreationError"));
            else
                MessageBox.Show(ResourceHelper.GetString("MeshCreationFinished"));

            m_btnCancel.Enabled = false;
            m_btnClose.Enabled = true;
        }

        private bool CreateMesh(DoWorkEventArgs e)
        {
            PsiDetail3DElement element = m_Element;
            MeshGenerator3D generator = new MeshGenerator3D(element, e);
            bool result = generator.createMesh(this);
            if (element.mesh3D == null)
                return false;
            return true;
        }

        #endregion

        #region Events

        private void OnCancel(object sender, EventArgs e)
        {
            m_Worker.CancelAsync();
            this.DialogResult = DialogResult.Abort;
            Close();
        }

        private void OnClosing(object sender, FormClosingEventArgs e)
        {
            m_Worker.CancelAsync();
        }

        private void OnClose(object sender, EventArgs e)
        {
            m_Worker.CancelAsync();
            this.DialogResult = DialogResult.OK;
            Close();
        }

        private void MeshCreatorControl_Paint(object sender, PaintEventArgs e)
        {
            if (m_Bitmap == null)
                return;
            s_PaintCount++;
            e.Graphics.DrawImage(m_Bitmap, 0, 0);
        }

        private void onLoad(object sender, EventArgs e)
        {
            m_btnCancel.Enabled = true;
            m_btnClose.Enabled = false;
            m_Worker = new BackgroundWorker();
            m_Worker.WorkerReportsProgress = true;
            m_Worker.WorkerSupportsCancellation = true;
            m_Worker.DoWork += new DoWorkEventHandler(this.OnDoWork);
            m_Worker.ProgressChanged += new ProgressChangedEventHandler(this.OnProgressChanged);
            m_Worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(this.OnWorkCompleted);
            timer1.Interval = 500;
            timer1.Start();
        }

        private void MeshCreatorControl_Layout(object sender, LayoutEventArgs e)
        {
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            timer1.Stop();
            m_Worker.RunWorkerAsync();
        }

        #endregion

        #region Drawing

        public Poly2ExList TransformBuffer()
        {
            Poly2ExList result = new Poly2ExList();
            Vector3 transformed = new Vector3();
            foreach (Poly3Ex poly3Ex in m_SuperElementBuffer)
            {
                Poly2Ex poly2Ex = new Poly2Ex();
                foreach (Poly3 contour in poly3Ex.Contours)
                {
                    Poly2 poly2 = new Poly2();
                    foreach (Vector3 point in contour.Points)
                    {
                        transformed = m_ViewMat.MultPoint(point);
                        poly2.Points.Add(new Vector2(transformed.x, transformed.y));
                    }
                    poly2Ex.Contours.Add(poly2);
                }
                result.Add(poly2Ex);
            }
            return result;
        }

        public bool IntervalRefresh(int interval)
        {
            s_RefreshCount++;
            if (s_RefreshCount > interval)
            {
                s_RefreshCount = 0;
                Application.DoEvents();
                m_Worker.ReportProgress(s_RefreshCount, new Mesh3DEventArgs(DescriptionRefresh, this, null));
                return true;
            }
            return false;
        }

        public void InitView(double angleView, double angleSlope)
        {
            try
            {
                m_ViewMat = Matrix34.RotationZ(-angleView * Math.PI / 180d) * Matrix34.RotationX(angleSlope * Math.PI / 180d);
                BBox2 bbox = new BBox2();
                Poly2ExList polys = TransformBuffer();
                foreach (Poly2Ex poly in polys)
                {
                    BBox2 polyBox = poly.GetBBox();
                    bbox.min.x = Math.Min(polyBox.min.x, bbox.min.x);
                    bbox.min.y = Math.Min(polyBox.min.y, bbox.min.y);
                    bbox.max.x = Math.Max(polyBox.max.x, bbox.max.x);
                    bbox.max.y = Math.Max(polyBox.max.y, bbox.max.y);
                }

                m_Bitmap = new Bitmap(m_PictureBox.Width, m_PictureBox.Height);
                Graphics graphics = Graphics.FromImage(m_Bitmap);
                graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
                PointF origin = new PointF((float)bbox.min.x, (float)bbox.min.y);
                PointF extent = new PointF((float)bbox.Width, (float)bbox.Height);
                PointF viewSize = new PointF((float)m_PictureBox.Width, (float)m_PictureBox.Height);
                m_PlotManager = new MeshPlotManager(graphics, origin, extent, viewSize, m_ViewMat);

                foreach (Poly2Ex poly in polys)
                {
                    foreach (Poly2 contour in poly.Contours)
                    {
                        m_PlotManager.DrawPolygon(Pens.LightGray, contour);
                    }
                }
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(this, "InitView failed", ex, Brivelin.PrilaZo.LoggingType.Error);
            }
        }

        public void AddToSuperElementBuffer(Brivelin.CySolid.Solid solid)
        {
            if (solid == null)
                return;
            Poly3ExList faces = solid.FacesPolys();
            if (faces != null)
            {
                if (faces.Count > 3)
                    m_SuperElementBuffer.AddRange(faces);
            }
        }

        public void Writeln(string s)
        {
            m_lbMessages.Items.Add(s);
        }

        public void Write(string s)
        {
            int last = m_lbMessages.Items.Count - 1;
            if (last >= 0)
            {
                m_lbMessages.Items[last] = string.Concat(m_lbMessages.Items[last], s);
            }
        }

        internal void RefreshView()
        {
            m_PictureBox.Refresh();
        }

        public MeshPlotManager PlotManager
        {
            get { return m_PlotManager; }
        }

        public Matrix34 ViewMat
        {
            get { return m_ViewMat; }
            set { m_ViewMat = value; }
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }


        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MeshCreatorControl));
            this.m_PictureBox = new System.Windows.Forms.PictureBox();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.m_lbMessages = new System.Windows.Forms.ListBox();
            this.m_btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.m_btnClose = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.m_PictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // m_PictureBox
            // 
            this.m_PictureBox.BackColor = System.Drawing.Color.White;
            this.m_PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.m_PictureBox, "m_PictureBox");
            this.m_PictureBox.Name = "m_PictureBox";
            this.m_PictureBox.TabStop = false;
            this.m_PictureBox.Paint += new System.Windows.Forms.PaintEventHandler(this.MeshCreatorControl_Paint);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // m_lbMessages
            // 
            resources.ApplyResources(this.m_lbMessages, "m_lbMessages");
            this.m_lbMessages.FormattingEnabled = true;
            this.m_lbMessages.Name = "m_lbMessages";
            // 
            // m_btnCancel
            // 
            resources.ApplyResources(this.m_btnCancel, "m_btnCancel");
            this.m_btnCancel.Name = "m_btnCancel";
            this.m_btnCancel.Click += new System.EventHandler(this.OnCancel);
            // 
            // m_btnClose
            // 
            resources.ApplyResources(this.m_btnClose, "m_btnClose");
            this.m_btnClose.Name = "m_btnClose";
            this.m_btnClose.Click += new System.EventHandler(this.OnClose);
            // 
            // MeshCreatorControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_btnClose);
            this.Controls.Add(this.m_btnCancel);
            this.Controls.Add(this.m_lbMessages);
            this.Controls.Add(this.m_PictureBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MeshCreatorControl";
            this.ShowIcon = false;
            this.Load += new System.EventHandler(this.onLoad);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.MeshCreatorControl_Layout);
            this.FormClosing += new FormClosingEventHandler(this.OnClosing);
            ((System.ComponentModel.ISupportInitialize)(this.m_PictureBox)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
