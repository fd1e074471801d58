/*
 * Shows an imported CAD image's extents next to the view it is placed in, and lets the user set
 * the scale factor between them. The constructor fills the image-size and view-size boxes. It then
 * calls CalculateViewDimensions to write the scaled image extents and UpdateSketch to redraw the
 * preview. The same pair reruns whenever the scale factor changes. UpdateSketch reads only the
 * numeric boxes, so they must be filled before it is called. UpdateDialogData copies the view
 * scale between numericEditor1 and a View2DProperties object, and on the dialog-to-data path it
 * also recomputes the view size and scale factor.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Views;
using Brivelin.CyGUI.Sketches;
using Brivelin.AECPlus.Tools;
using CADImport;
using Brivelin.CyMath;
using Infragistics.Win.Misc;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.Plugins.C1DxfDwg.Forms
{
    public partial class ViewScaleDlg : CyDialog
    {
        private GroupBox groupBoxViewDim;
        private BatiNumericBox numericBoxViewDimY;
        private UltraLabel label5;
        private BatiNumericBox numericBoxViewDimX;
        private UltraLabel label4;
        private GroupBox groupBoxScale;
        private BatiNumericBox m_numericEditorScaleData;
        private UltraLabel label3;
        private BatiNumericBox numericBoxViewScale;
        private UltraLabel label2;
        private BatiNumericBox numericBoxViewDimScale;
        private UltraLabel label1;
        private GroupBox groupBoxDwgDim;
        private BatiNumericBox numericBoxDwgHeight;
        private UltraLabel label6;
        private BatiNumericBox numericBoxDwgWidth;
        private UltraLabel label7;
        private SketchDynamic m_sketch;
        private UltraGroupBox ultraGroupBox1;
        private Label labelExampleData;
        private Brivelin.CyGUI.Controls.NumericEditor numericEditor1;
        private UltraLabel ultraLabel1;
        private System.ComponentModel.IContainer m_components;

        /// <summary>
        /// Factor from image units to view units; CalculateViewDimensions multiplies the image
        /// extents by it, and ScaleFactor exposes it.
        /// </summary>
        private double m_scaleFactor = 1.0;
        /// <summary>
        /// Either the size passed to the constructor or the one returned by
        /// ImportDlg2.ComputeViewSize; only the absolute values of x and y are shown.
        /// </summary>
        private Vector3 m_imageViewSize;
        private CADImage m_image;
        /// <summary>
        /// Passed to ImportDlg2.ComputeViewSize when the dialog writes back to its data.
        /// </summary>
        private IView cyView;

        /// <summary>
        /// Returns the factor in effect at the time of reading: the constructor argument, a value
        /// committed by leaving the scale box, or the one ComputeViewSize produced.
        /// </summary>
        public double ScaleFactor
        {
            get
            {
                return m_scaleFactor;
            }
        }

        /// <summary>
        /// The numeric boxes are filled before CalculateViewDimensions and UpdateSketch run,
        /// because UpdateSketch takes every size from those boxes rather than from the fields.
        /// </summary>
        public ViewScaleDlg(IView view, Vector3 size, CADImage image, double scalefactor)
        {
            //
            //Initialize components.
            //
            this.InitializeComponent();

            cyView = view;

            //
            //Event handler for changed data.
            //
            this.numericEditor1.ValueChanged +=
                new EventHandler(this.OnDialogChanged);
            this.m_imageViewSize = size;
            this.m_image = image;
            // The chained assignment keeps the field and the box equal, so leaving the box without
            // editing it does not trigger a recompute in OnScaleFactorValueChanged.
            this.m_numericEditorScaleData.Value = m_scaleFactor = scalefactor;

            this.numericBoxDwgHeight.Value = image.AbsHeight;
            this.numericBoxDwgWidth.Value = image.AbsWidth;

            // Abs is used because the size vector's components may be negative; the preview needs
            // only magnitudes.
            this.numericBoxViewDimY.Value = Math.Abs(m_imageViewSize.y);
            this.numericBoxViewDimX.Value = Math.Abs(m_imageViewSize.x);
   
            this.CalculateViewDimensions();
            this.UpdateSketch();
        }


        #region Utility Functions

        /// <summary>
        /// Writes image height and width times the scale factor into two boxes; for example,
        /// extents of 200 by 300 at factor 0.5 give 100 and 150. Returns false with no change when
        /// there is no image, and also when an exception is caught and logged.
        /// </summary>
        private bool CalculateViewDimensions()
        {
            try
            {
                if (m_image == null)
                {
                    return false;
                }

                this.numericBoxViewScale.Value = Math.Abs(m_image.PureExtents.Height) * m_scaleFactor;
                this.numericBoxViewDimScale.Value = Math.Abs(m_image.PureExtents.Width) * m_scaleFactor;

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);

                return false;
            }
        }


        /// <summary>
        /// Rebuilds the preview from scratch on every call: it clears the item list, then adds the
        /// scaled image, the view frame and a band above the frame. Returns false if anything
        /// throws, after logging.
        /// </summary>
        private bool UpdateSketch()
        {
            try
            {
                m_sketch.ItemList.Clear();

                double dwgheight = this.numericBoxViewDimY.Value;
                double dwgwidth = this.numericBoxViewDimX.Value;
                double viewheight = this.numericBoxViewScale.Value;
                double viewwidth = this.numericBoxViewDimScale.Value;

                // These are the corners of the scaled image rectangle, centred inside the view
                // rectangle. With a view of 100 by 80 and an image of 60 by 40 they are (20,20),
                // (80,20), (80,60) and (20,60). An image larger than the view gives negative
                // coordinates and overhangs the frame.
                Vector2 screenCoord1 = new Vector2(
                    (0.5 * dwgwidth - viewwidth * 0.5),
                    (0.5 * dwgheight - viewheight * 0.5));

                Vector2 screenCoord2 = new Vector2(
                    (0.5 * dwgwidth + viewwidth * 0.5),
                    (0.5 * dwgheight - viewheight * 0.5));

                Vector2 screenCoord3 = new Vector2(
                    (0.5 * dwgwidth + viewwidth * 0.5),
                    (0.5 * dwgheight + viewheight * 0.5));

                Vector2 screenCoord4 = new Vector2(
                   (0.5 * dwgwidth - viewwidth * 0.5),
                   (0.5 * dwgheight + viewheight * 0.5));

                Poly2 poly = new Poly2();
                bool b = poly.AddPoint(screenCoord1);
                b = poly.AddPoint(screenCoord2);
                b = poly.AddPoint(screenCoord3);
                b = poly.AddPoint(screenCoord4);

                SketchPolygon sketch = new SketchPolygon(m_sketch, poly);
                sketch.Filling.FillColor = Color.FromArgb(50, Color.Red);

                sketch.Filling.BackColor = Color.WhiteSmoke;
                sketch.Filling.FillStyle = FillStyle.Solid;

                sketch.LineProps.LineColor = Color.Blue;
                sketch.LineProps.Width = 1.0f;

                sketch.ToolTipText = ResourceHelper.GetString("ImportModify");

                int ret = m_sketch.AddPrimitive(sketch);

                // The view frame runs from the origin to the full view width and height, so the
                // image rectangle above sits centred within it.
                poly = new Poly2();
                b = poly.AddPoint(new Vector2(0.0, 0.0));
                b = poly.AddPoint(new Vector2(dwgwidth, 0.0));
                b = poly.AddPoint(new Vector2(dwgwidth, dwgheight));
                b = poly.AddPoint(new Vector2(0.0, dwgheight));

                sketch = new SketchPolygon(m_sketch, poly);
                sketch.Filling.FillColor = Color.FromArgb(75, Color.Gray);

                sketch.Filling.BackColor = Color.WhiteSmoke;
                sketch.Filling.FillStyle = FillStyle.Solid;

                sketch.LineProps.LineColor = Color.Black;
                sketch.LineProps.Width = 1.0f;

                sketch.ToolTipText = ResourceHelper.GetString("Import");

                ret = m_sketch.AddPrimitive(sketch);

                // A solid strip on top of the frame, 5% of the view height tall; a height of 80
                // gives a band from 80 to 84.
                poly = new Poly2();
                b = poly.AddPoint(new Vector2(0.0, dwgheight));
                b = poly.AddPoint(new Vector2(dwgwidth, dwgheight));
                b = poly.AddPoint(new Vector2(dwgwidth, dwgheight * 1.05));
                b = poly.AddPoint(new Vector2(0.0, dwgheight * 1.05));

                sketch = new SketchPolygon(m_sketch, poly);
                sketch.Filling.FillColor = Color.Gray;

                sketch.Filling.BackColor = Color.WhiteSmoke;
                sketch.Filling.FillStyle = FillStyle.Solid;

                sketch.LineProps.LineColor = Color.Black;
                sketch.LineProps.Width = 1.0f;

                sketch.ToolTipText = ResourceHelper.GetString("Import");

                ret = m_sketch.AddPrimitive(sketch);

                // Fits all three polygons into the preview after they have been added.
                m_sketch.ZoomAll(10.0);

                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);

                return false;
            }
        }

        /// <summary>
        /// The designer hooks this to the scale box's Leave event, so it runs when focus leaves the
        /// box, not on each keystroke. The exact double comparison means only a changed value
        /// triggers a recompute and redraw.
        /// </summary>
        private void OnScaleFactorValueChanged(System.Object sender,
            System.EventArgs e)
        {
            if (m_numericEditorScaleData.Value.Equals(m_scaleFactor) == false)
            {
                m_scaleFactor = m_numericEditorScaleData.Value;

                //
                //Calculate view extents..
                //
                bool b = CalculateViewDimensions();

                b = UpdateSketch();
            }
        }
        #endregion

        #region BaseClass Support
        /// <summary>
        /// When updateDialogData is true, values flow from the dialog into Data; when it is false,
        /// they flow from Data into the dialog.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(
            bool updateDialogData)
        {
            try
            {
                // The flag is set below before any control is written, so a call re-entered
                // through a control's change event returns NoOperation instead of recursing.
                if (updatingDialogData)
                {
                    return UpdateDialogDataResult.NoOperation;
                }

                // Any Data that is not a View2DProperties is rejected without touching the
                // controls.
                View2DProperties data = Data as View2DProperties;
                if (data == null)
                {
                    return UpdateDialogDataResult.DataTypeInvalid;
                }

                updatingDialogData = true;

                UpdateDialogDataResult updateDialogDataResult;
                if (updateDialogData)
                {
                    //
                    //Dialog to data..
                    //
                    data.Scale = numericEditor1.Value;

                    // A fixed 1.0 is passed in. The out parameters overwrite both m_imageViewSize
                    // and m_scaleFactor, replacing any factor typed into the scale box.
                    double scalefactor = 1.0;
                    //
                    //Calculate view extents..
                    //
                    ImportDlg2.ComputeViewSize(cyView, scalefactor,
                        m_image.PureExtents.Width,
                        m_image.PureExtents.Height,
                        out m_imageViewSize,
                        out m_scaleFactor);

                    // The boxes are refreshed before CalculateViewDimensions and UpdateSketch for
                    // the same reason as in the constructor.
                    this.m_numericEditorScaleData.Value = m_scaleFactor;

                    this.numericBoxViewDimY.Value = Math.Abs(m_imageViewSize.y);
                    this.numericBoxViewDimX.Value = Math.Abs(m_imageViewSize.x);

                    bool b = CalculateViewDimensions();

                    b = UpdateSketch();

                    updateDialogDataResult = UpdateDialogDataResult.DataValidated;
                }
                else
                {
                    // This direction sets only the view scale editor; the scale factor, the sizes
                    // and the preview stay as they were.
                    this.numericEditor1.Value = data.Scale;

                    updateDialogDataResult = UpdateDialogDataResult.DialogUpdated;
                }

                updatingDialogData = false;

                return updateDialogDataResult;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);

                return UpdateDialogDataResult.NoOperation;
            }
        }


        /// <summary>
        /// Disposes the component container when one exists, then lets the base class release the
        /// form and its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (m_components != null))
            {
                m_components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion        
    }
}
