/*
 * Shows a CAD drawing in a viewer control and, when OK is clicked, turns its entities into the
 * view's 2D objects. The click computes a fit factor for the drawing against the view's client
 * area and offers it in ViewScaleDlg. It then builds a CadEntityConverter with the confirmed
 * factor and runs every entity through ProcessEntity. The converter field stays null until that
 * point, so V2dObjects returns null after a cancel, a failure or a missing image. The form closes
 * and disposes itself at the end of every click.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Resources;
using System.Drawing;
using CADImport;
using CADImport.CADImportControls;
using CADImport.Literals;
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Views;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using A;
using C = A.KB;

namespace Brivelin.Plugins.C1DxfDwg.Forms
{
    public class ImportDlg2 : Form
    {
        /// <summary>
        /// Created only after the scale dialog returns OK; ProcessEntity and V2dObjects both test
        /// it for null.
        /// </summary>
        private CadEntityConverter converter;
        private IView view;
        /// <summary>
        /// Static, so the view scale read on one import is still held by later dialogs.
        /// </summary>
        internal static double lastViewScale = 50.0;
        private IContainer components;
        private Button okButton;
        private CADViewerControl cadViewer;

        public ImportDlg2(IView View)
        {
            this.view = View;
            this.InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            // Exceptions from the registration call are swallowed so the form still loads.
            try
            {
                string name = C.L(1578);
                string text = C.L(1599);
                string text2 = C.L(1638);
                bool flag = Protection.Register(name, text, text2, false);
            }
            catch
            {
            }
            base.OnLoad(e);
        }

        private void OkButton_Click(object sender, EventArgs e)
        {
            ViewScaleDlg viewScaleDlg = null;
            try
            {
                // Returning here still runs the finally block, so clicking OK with no drawing
                // loaded just closes the form.
                if (this.cadViewer.Image == null)
                {
                    return;
                }

                Vector3 vector;
                double num;
                // Scale 1.0 leaves the view size unscaled; num receives the suggested factor that
                // fits the drawing's pure extents into the view.
                ImportDlg2.ComputeViewSize(this.view, 1.0, this.cadViewer.Image.PureExtents.Width, this.cadViewer.Image.PureExtents.Height, out vector, out num);
                viewScaleDlg = new ViewScaleDlg(this.view, vector, this.cadViewer.Image, num);
                CyDialogData cyDialogData = (this.view.ViewMap.ViewFoil as BView2D).ViewProps;
                View2DProperties view2DProperties = cyDialogData as View2DProperties;
                if (view2DProperties != null)
                {
                    // Records the view's current scale before the dialog can change anything.
                    ImportDlg2.lastViewScale = view2DProperties.Scale;
                }

                // On cancel the converter stays null, so V2dObjects reports nothing to import.
                if (viewScaleDlg.ShowDialog(cyDialogData) != DialogResult.OK)
                {
                    return;
                }

                // The factor chosen in the dialog replaces the computed suggestion.
                num = viewScaleDlg.ScaleFactor;
                this.converter = new CadEntityConverter(this.view, this.cadViewer.Image, num);
                CADImage image = this.cadViewer.Image;
                CADEntityProc cADEntityProc = new CADEntityProc(this.ProcessEntity);
                CADIterate iterOpt = this.converter.CADIterate;
                image.Converter.AutoInsert = true;
                // Passes ProcessEntity as the per-entity callback, with the converter's iteration
                // options.
                image.Converter.Iterate(cADEntityProc, null, iterOpt);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            finally
            {
                // Runs on every path, including early returns and exceptions: the scale dialog is
                // freed, then this form is closed and disposed.
                if (viewScaleDlg != null)
                {
                    viewScaleDlg.Dispose();
                }

                this.Close();
                this.Dispose(true);
            }
        }

        /// <summary>
        /// Outputs viewSize, the world-space size of the view's normal client area times scale,
        /// and scaleFactor, the factor fitting a width-by-height drawing with 20% margin. Example:
        /// viewSize.x 120, width 200 gives 120/(200*1.2) = 0.5. scaleFactor stays 1.0 on failure.
        /// </summary>
        internal static void ComputeViewSize(IView view, double scale, double width, double height, out Vector3 viewSize, out double scaleFactor)
        {
            scaleFactor = 1.0;
            viewSize = new Vector3();
            try
            {
                int normalWidth = view.FormProps.FormProps.NormalWidth;
                int normalHeight = view.FormProps.FormProps.NormalHeight;
                // Maps the device corners (0,0) and (NormalWidth, NormalHeight) to world
                // coordinates; their difference can have negative components, which is why the
                // ratios below take absolute values.
                Vector3 vector = view.ViewMap.View.ViewMap.DCtoWC(new Point(0, 0));
                Vector3 vector2 = view.ViewMap.View.ViewMap.DCtoWC(new Point(normalWidth, normalHeight));
                viewSize = vector2 - vector;
                viewSize = viewSize * scale;
                double val = System.Math.Abs(width);
                double val2 = System.Math.Abs(height);
                double val3 = System.Math.Abs(viewSize.x / (val * 1.2));
                double val4 = System.Math.Abs(viewSize.y / (val2 * 1.2));
                // The smaller ratio makes both axes fit: a 120 by 60 view and a 200 by 200 drawing
                // give 0.5 and 0.25, so 0.25. A zero width gives an infinite ratio, and the other
                // axis decides.
                scaleFactor = System.Math.Min(val3, val4);
                // Factors near or above 1 become exactly 1, so a drawing that already fits is
                // never enlarged.
                if (scaleFactor > 0.9999)
                {
                    scaleFactor = 1.0;
                }
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Returns false if no converter exists or conversion throws; otherwise hands the entity to
        /// the converter, whose DV2DObjList is what V2dObjects exposes.
        /// </summary>
        private bool ProcessEntity(CADEntity entity)
        {
            try
            {
                if (this.converter == null)
                {
                    return false;
                }

                this.converter.CADEntToV2DObj(entity);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        public V2DObjectList V2dObjects
        {
            get
            {
                if (this.converter != null)
                {
                    return this.converter.DV2DObjList;
                }

                return null;
            }
        }

        public string Filname
        {
            get
            {
                return this.cadViewer.InFileName;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// The viewer starts with no image, which is the case OkButton_Click guards against.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(ImportDlg2));
            this.okButton = new Button();
            this.cadViewer = new CADViewerControl();
            base.SuspendLayout();
            componentResourceManager.ApplyResources(this.okButton, C.L(1896));
            this.okButton.DialogResult = DialogResult.OK;
            this.okButton.Name = C.L(1896);
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new EventHandler(this.OkButton_Click);
            componentResourceManager.ApplyResources(this.cadViewer, C.L(1917));
            this.cadViewer.ColorDraw = true;
            this.cadViewer.DimensionVisible = true;
            this.cadViewer.EntityPropertyGridVisible = true;
            this.cadViewer.EntityTreeVisible = true;
            this.cadViewer.Image = null;
            this.cadViewer.ImagePreviousScale = 1f;
            this.cadViewer.ImageScale = 1f;
            this.cadViewer.InFileName = "";
            this.cadViewer.LayoutsPanelVisible = true;
            this.cadViewer.LeftImagePosition = 0f;
            this.cadViewer.Name = C.L(1917);
            this.cadViewer.OutFileName = "";
            this.cadViewer.Position = (System.Drawing.PointF)componentResourceManager.GetObject(C.L(1952));
            this.cadViewer.PreviousPosition = (System.Drawing.PointF)componentResourceManager.GetObject(C.L(2005));
            this.cadViewer.PropertyEntityPanelVisible = true;
            this.cadViewer.ShowLineWeight = false;
            this.cadViewer.StatusBarPanelVisible = true;
            this.cadViewer.TextVisible = true;
            this.cadViewer.ToolsPanelVisible = true;
            this.cadViewer.TopImagePosition = 0f;
            this.cadViewer.VisibleAreaSize = new System.Drawing.SizeF(0f, 0f);
            componentResourceManager.ApplyResources(this, C.L(1550));
            base.Controls.Add(this.cadViewer);
            base.Controls.Add(this.okButton);
            base.Name = C.L(2074);
            base.ResumeLayout(false);
        }

    }
}
