/*
 * Provides a dialog page that edits an image's width, height, angle and aspect-ratio lock. A white
 * preview panel paints the data's shape type with the current fill and line settings.
 * UpdateDialogData moves values between the numeric fields and the Image2DProperties in either
 * direction. It then lets KeepAspectRatio recompute the dependent side and EnableControls disable
 * whichever field is derived. The shared updatingDialogData flag stops control events raised
 * during these transfers, and the radio buttons' mirrored updates, from re-entering. The line and
 * fill preview controls are bound to the data in OnInitDialogPage and repaint the preview whenever
 * they change.
 */
using System;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Graphics2D;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.PlugIns.Graphics2D
{
    /// <summary>
    /// Dialog Page for Image2D properties.
    /// </summary>
    public class Image2DPropertyPage : CyUserDialogPage
    {
        public Image2DPropertyPage()
        {
            // Must run before the subscriptions below, because it creates every control these
            // lines reference.
            InitializeComponent();

            // edits reach the data (Changed), so OK writes them back, as the point page's colour does
            this.LinePreview.PropertiesChanged += new PropertiesChangedEventHandler(this.OnLinePreviewChanged);
            this.FillPreview.PropertiesChanged += new PropertiesChangedEventHandler(this.OnFillPreviewChanged);
            // Width, height, angle and the lock checkbox all report through the base class's
            // non-visual change handler; the two radio buttons are wired separately in
            // InitializeComponent.
            this.NumFieldWidth.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
            this.NumFieldHeight.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
            this.NumFieldAngle.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
            this.KeepAspectRatioCheckBox.CheckedChanged += new EventHandler(this.OnNonVisualParamChanged);
        }

        private System.Windows.Forms.GroupBox LineProperties;
        private System.Windows.Forms.Panel PreviewPanel;
        private Brivelin.CyGUI.Drawing.FillPropertiesPreview FillPreview;
        private Brivelin.CyGUI.Drawing.LinePropertiesPreview LinePreview;
        private System.Windows.Forms.Label labelLinePreview;
        private System.Windows.Forms.Label labelFillPreview;
        private System.Windows.Forms.GroupBox SizeGroup;
        private Brivelin.CyGUI.Controls.NumericEditor NumFieldHeight;
        private Brivelin.CyGUI.Controls.NumericEditor NumFieldWidth;
        private System.Windows.Forms.Label WidthLabel;
        private System.Windows.Forms.Label HeightLabel;
        private System.Windows.Forms.Label label2;
        /// <summary>
        /// Limited to plus or minus 2π by InitializeComponent.
        /// </summary>
        private Brivelin.CyGUI.Controls.NumericEditor NumFieldAngle;
        private System.Windows.Forms.RadioButton KeepHeightOrientRadioButton;
        private System.Windows.Forms.CheckBox KeepAspectRatioCheckBox;
        private System.Windows.Forms.RadioButton KeepWidthOrientRadioButton;
        /// <summary>
        /// Holds designer components and is disposed together with the page.
        /// </summary>
        private System.ComponentModel.Container components = null;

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

        /// <summary>
        /// Points the line and fill previews at the data's line and fill settings only when the
        /// data is Filled2DProperties, and only then hands over to the base initialisation; other
        /// data leaves the previews as they were.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            Filled2DProperties props = this.Data as Filled2DProperties;
            if (props != null)
            {
                this.LinePreview.LineProperties = props.LineProps;
                this.FillPreview.FillProperties = props.FillProps;
            }

            base.OnInitDialogPage(sender, e);
        }

        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // Writing field values below raises their change events; while the flag is set, any
            // nested call returns NoOperation instead of transferring again.
            if (updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }

            Image2DProperties imgProps = this.Data as Image2DProperties;
            if (imgProps == null)
            {
                return UpdateDialogDataResult.DataTypeInvalid;
            }

            updatingDialogData = true;
            UpdateDialogDataResult result;

            // False fills the controls from the data and reports DialogUpdated; true writes the
            // controls back into the data and reports DataValidated.
            if (!updateDialogData)
            {
                this.NumFieldWidth.Value = imgProps.Width;
                this.NumFieldHeight.Value = imgProps.Height;
                this.NumFieldAngle.Value = imgProps.Angle;
                this.KeepAspectRatioCheckBox.Checked = imgProps.KeepAspectRatio;
                this.KeepWidthOrientRadioButton.Checked = imgProps.KeepWidth;
                // The two radio buttons are set to opposite states, matching the single KeepWidth
                // flag.
                this.KeepHeightOrientRadioButton.Checked = !imgProps.KeepWidth;

                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                imgProps.Width = this.NumFieldWidth.Value;
                imgProps.Height = this.NumFieldHeight.Value;
                imgProps.Angle = this.NumFieldAngle.Value;
                imgProps.KeepAspectRatio = this.KeepAspectRatioCheckBox.Checked;
                imgProps.KeepWidth = this.KeepWidthOrientRadioButton.Checked;

                result = UpdateDialogDataResult.DataValidated;
            }

            // Runs in both directions, so even a plain load can rewrite the derived width or
            // height in the data; the recomputed values are then pushed back into the fields.
            if (KeepAspectRatio(imgProps))
            {
                this.NumFieldWidth.Value = imgProps.Width;
                this.NumFieldHeight.Value = imgProps.Height;
            }

            // Enabled states follow the final data values, after any aspect adjustment.
            EnableControls(imgProps);

            updatingDialogData = false;

            return result;
        }

        /// <summary>
        /// Keeps the height button opposite to this one. Setting it fires that button's handler,
        /// which returns at once because the flag is set, so the page is notified only once, with
        /// this button as sender.
        /// </summary>
        private void OnWidthAspectRadioButtonCheckedChanged(object sender, System.EventArgs e)
        {
            if (updatingDialogData)
            {
                return;
            }
            updatingDialogData = true;

            this.KeepHeightOrientRadioButton.Checked = !this.KeepWidthOrientRadioButton.Checked;

            updatingDialogData = false;

            this.OnDialogPageChanged(this.KeepWidthOrientRadioButton, null);
        }

        /// <summary>
        /// Mirror of the width handler, keeping the width button opposite to the height button.
        /// </summary>
        private void OnHeightAspectRadioButtonCheckedChanged(object sender, System.EventArgs e)
        {
            if (updatingDialogData)
            {
                return;
            }
            updatingDialogData = true;

            this.KeepWidthOrientRadioButton.Checked = !this.KeepHeightOrientRadioButton.Checked;

            updatingDialogData = false;

            this.OnDialogPageChanged(this.KeepHeightOrientRadioButton, null);
        }

        /// <summary>
        /// Reports the line change to the base class and repaints the preview panel without
        /// invalidating its child controls.
        /// </summary>
        private void OnLinePreviewChanged(object sender, PropertiesPreviewEventArgs e)
        {
            base.OnNonVisualParamChanged(sender, e);
            this.PreviewPanel.Invalidate(false);
        }

        /// <summary>
        /// Reports the fill change to the base class and repaints the preview panel without
        /// invalidating its child controls.
        /// </summary>
        private void OnFillPreviewChanged(object sender, PropertiesPreviewEventArgs e)
        {
            base.OnNonVisualParamChanged(sender, e);
            this.PreviewPanel.Invalidate(false);
        }

        /// <summary>
        /// Paints the data's shape type twice: first filled with the fill preview's brush, then
        /// outlined with a pen built from the line preview. The fill is inset 11 pixels from each
        /// edge and the outline 10, so the outline sits one pixel outside the fill. For a 100 by 80
        /// client area the rectangle fills at (11,11) size 78×58 and is outlined at (10,10) size
        /// 80×60. Any exception is caught and logged, leaving whatever was already drawn.
        /// </summary>
        private void OnPreviewPanelPaint(object sender, PaintEventArgs e)
        {
            try
            {
                Filled2DProperties props = this.Data as Filled2DProperties;
                if (props == null)
                {
                    return;
                }

                Graphics g = e.Graphics;
                // Shapes are fitted to the panel's client area, not the clip area.
                RectangleF r = this.PreviewPanel.ClientRectangle;

                Brush brush = FillPreview.FillProperties.CreateBrush();
                // Without a brush the fill is skipped, but the outline below is still drawn.
                if (brush != null)
                {
                    using (brush)
                    {
                        switch (props.Filled2DType)
                        {
                            case Filled2DType.Rect:
                                g.FillRectangle(brush, r.Left + 11, r.Top + 11, r.Width - 22, r.Height - 22);
                                break;
                            // Same six-corner outline as the pen pass below, with every corner
                            // moved one pixel inside it.
                            case Filled2DType.Poly:
                                int x = (int)r.Left;
                                int y = (int)r.Top;
                                int h = (int)r.Height;
                                int w = (int)r.Width;
                                System.Drawing.Point[] arrow = new System.Drawing.Point[6];
                                arrow[0] = new System.Drawing.Point(x + 11, y + 11);
                                arrow[1] = new System.Drawing.Point(x + 11, y + h - 11);
                                arrow[2] = new System.Drawing.Point(x + w / 2 - 1, y + h - 11);
                                arrow[3] = new System.Drawing.Point(x + w / 2 - 1, y + h / 2 - 1);
                                arrow[4] = new System.Drawing.Point(x + w - 11, y + h / 2 - 1);
                                arrow[5] = new System.Drawing.Point(x + w - 11, y + 11);
                                g.FillPolygon(brush, arrow);
                                break;
                            // Uses the shorter side so the circle fits; for a 100×80 area the
                            // diameter is 80 − 22 = 58, centred at (50,40) and drawn from (21,11).
                            case Filled2DType.Circle:
                                int size = (int)r.Width - 22;
                                if (r.Height < r.Width)
                                {
                                    size = (int)r.Height - 22;
                                }
                                System.Drawing.Point center = new System.Drawing.Point((int)r.Left + (int)r.Width / 2, (int)r.Top + (int)r.Height / 2);
                                g.FillEllipse(brush,
                                    center.X - (size) / 2,
                                    center.Y - (size) / 2,
                                    size,
                                    size);
                                break;
                            case Filled2DType.Ellipse:
                                g.FillEllipse(brush, r.Left + 11, r.Top + 11, r.Width - 22, r.Height - 22);
                                break;
                            case Filled2DType.Arc:
                                // Pie slice starting at 45 degrees and sweeping 145 degrees,
                                // measured clockwise as GDI+ does; the outline uses the same
                                // angles.
                                g.FillPie(brush, r.Left + 11, r.Top + 11, r.Width - 22, r.Height - 22, 45, 145);
                                break;
                        }
                    }
                }

                System.Drawing.Pen pen;
                // The DIN_128_21 style gets a custom dash pattern computed from the style table
                // entry for the pen style, a 10-unit dot size and the line width; other styles let
                // the line properties build their own pen.
                if (LinePreview.LineProperties.LineStyle == LineStyle.DIN_128_21)
                {
                    Brivelin.CyGUI.Drawing.GDILineStyle gdiLineStyle = CyGUI.Drawing.DrawUtil.LineStyleTable.GetGDILineStyle(LinePreview.LineProperties.PenStyle);
                    if (gdiLineStyle == null)
                    {
                        // With no matching table entry the fill stays drawn but the outline is
                        // left out.
                        return;
                    }
                    pen = new System.Drawing.Pen(LinePreview.LineProperties.LineColor);
                    if (pen == null)
                    {
                        return;
                    }
                    pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom;
                    pen.Width = LinePreview.LineProperties.SetGraphicsUnitWidth(e.Graphics);
                    float dotSize = 10.0f;
                    pen.DashPattern = gdiLineStyle.LineElement.ComputeDINLinePattern(dotSize, LinePreview.LineProperties.Width);
                }
                else
                {
                    pen = LinePreview.LineProperties.CreatePen(g);
                }

                if (pen == null)
                {
                    return;
                }

                using (pen)
                {
                    switch (props.Filled2DType)
                    {
                        case Filled2DType.Rect:
                            g.DrawRectangle(pen, r.Left + 10, r.Top + 10, r.Width - 20, r.Height - 20);
                            break;
                        // Six corners trace a rectangle with its lower-right quarter cut away;
                        // with w=100 and h=80 the points are (10,10), (10,70), (50,70), (50,40),
                        // (90,40), (90,10).
                        case Filled2DType.Poly:
                            int x = (int)r.Left;
                            int y = (int)r.Top;
                            int h = (int)r.Height;
                            int w = (int)r.Width;
                            System.Drawing.Point[] arrow = new System.Drawing.Point[6];
                            arrow[0] = new System.Drawing.Point(x + 10, y + 10);
                            arrow[1] = new System.Drawing.Point(x + 10, y + h - 10);
                            arrow[2] = new System.Drawing.Point(x + w / 2, y + h - 10);
                            arrow[3] = new System.Drawing.Point(x + w / 2, y + h / 2);
                            arrow[4] = new System.Drawing.Point(x + w - 10, y + h / 2);
                            arrow[5] = new System.Drawing.Point(x + w - 10, y + 10);
                            g.DrawPolygon(pen, arrow);
                            break;
                        case Filled2DType.Circle:
                            // Diameter is the shorter side minus 20, two pixels more than the
                            // filled circle, around the same centre.
                            int size = (int)r.Width - 20;
                            if (r.Height < r.Width)
                            {
                                size = (int)r.Height - 20;
                            }
                            System.Drawing.Point center = new System.Drawing.Point((int)r.Left + (int)r.Width / 2, (int)r.Top + (int)r.Height / 2);
                            g.DrawEllipse(pen,
                                center.X - (size) / 2,
                                center.Y - (size) / 2,
                                size,
                                size);
                            break;
                        case Filled2DType.Ellipse:
                            g.DrawEllipse(pen, r.Left + 10, r.Top + 10, r.Width - 20, r.Height - 20);
                            break;
                        case Filled2DType.Arc:
                            g.DrawPie(pen, r.Left + 10, r.Top + 10, r.Width - 20, r.Height - 20, 45, 145);
                            break;
                    }
                }
            }
            catch (Exception exc)
            {
                // Only the stack trace is logged, not the exception message.
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// With the ratio locked, only the kept side is editable because the other is derived from
        /// it, and the radio buttons choose which side that is. When unlocked or with null data,
        /// both fields are editable and the radio buttons are disabled.
        /// </summary>
        private void EnableControls(Image2DProperties props)
        {
            if (props != null)
            {
                if (props.KeepAspectRatio)
                {
                    this.NumFieldWidth.Enabled = props.KeepWidth;
                    this.NumFieldHeight.Enabled = !props.KeepWidth;
                    this.KeepWidthOrientRadioButton.Enabled = true;
                    this.KeepHeightOrientRadioButton.Enabled = true;
                }
                else
                {
                    this.NumFieldWidth.Enabled = true;
                    this.NumFieldHeight.Enabled = true;
                    this.KeepWidthOrientRadioButton.Enabled = false;
                    this.KeepHeightOrientRadioButton.Enabled = false;
                }
            }
            else
            {
                this.NumFieldWidth.Enabled = true;
                this.NumFieldHeight.Enabled = true;
                this.KeepWidthOrientRadioButton.Enabled = false;
                this.KeepHeightOrientRadioButton.Enabled = false;
            }
        }

        // returns true if size, not aspect ratio, was changed
        private bool KeepAspectRatio(Image2DProperties props)
        {
            // Null data or an unlocked ratio leaves the size untouched.
            if (props == null || !props.KeepAspectRatio)
            {
                return false;
            }

            // Derives the other side from the image's aspect ratio as width over height: width 200
            // with ratio 2 gives height 100; in the other branch height 50 with ratio 2 gives
            // width 100.
            if (props.KeepWidth)
            {
                props.Height = props.Width / props.FillProps.GetImageAspectRatio();
            }
            else
            {
                props.Width = props.Height *
                    props.FillProps.GetImageAspectRatio();
            }
            return true;
        }

        /// <summary>
        /// Builds the controls and applies their layout and texts from the page's resources. It
        /// also wires the preview panel's Paint event and both radio buttons' CheckedChanged
        /// handlers; the angle, width and height fields start at 1.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Image2DPropertyPage));
            this.LineProperties = new System.Windows.Forms.GroupBox();
            this.PreviewPanel = new System.Windows.Forms.Panel();
            this.FillPreview = new Brivelin.CyGUI.Drawing.FillPropertiesPreview();
            this.LinePreview = new Brivelin.CyGUI.Drawing.LinePropertiesPreview();
            this.labelFillPreview = new System.Windows.Forms.Label();
            this.labelLinePreview = new System.Windows.Forms.Label();
            this.SizeGroup = new System.Windows.Forms.GroupBox();
            this.KeepHeightOrientRadioButton = new System.Windows.Forms.RadioButton();
            this.KeepWidthOrientRadioButton = new System.Windows.Forms.RadioButton();
            this.KeepAspectRatioCheckBox = new System.Windows.Forms.CheckBox();
            this.HeightLabel = new System.Windows.Forms.Label();
            this.NumFieldAngle = new Brivelin.CyGUI.Controls.NumericEditor();
            this.WidthLabel = new System.Windows.Forms.Label();
            this.NumFieldHeight = new Brivelin.CyGUI.Controls.NumericEditor();
            this.NumFieldWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this.label2 = new System.Windows.Forms.Label();
            this.LineProperties.SuspendLayout();
            this.SizeGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.NumFieldAngle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumFieldHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumFieldWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // LineProperties
            // 
            this.LineProperties.Controls.Add(this.PreviewPanel);
            this.LineProperties.Controls.Add(this.FillPreview);
            this.LineProperties.Controls.Add(this.LinePreview);
            this.LineProperties.Controls.Add(this.labelFillPreview);
            this.LineProperties.Controls.Add(this.labelLinePreview);
            resources.ApplyResources(this.LineProperties, "LineProperties");
            this.LineProperties.Name = "LineProperties";
            this.LineProperties.TabStop = false;
            // 
            // PreviewPanel
            // 
            this.PreviewPanel.BackColor = System.Drawing.Color.White;
            this.PreviewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.PreviewPanel, "PreviewPanel");
            this.PreviewPanel.Name = "PreviewPanel";
            this.PreviewPanel.Paint += new System.Windows.Forms.PaintEventHandler(this.OnPreviewPanelPaint);
            // 
            // FillPreview
            // 
            this.FillPreview.Cursor = System.Windows.Forms.Cursors.Hand;
            this.FillPreview.FillProperties = null;
            resources.ApplyResources(this.FillPreview, "FillPreview");
            this.FillPreview.Name = "FillPreview";
            // 
            // LinePreview
            // 
            this.LinePreview.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.LinePreview, "LinePreview");
            this.LinePreview.Name = "LinePreview";
            // 
            // labelFillPreview
            // 
            resources.ApplyResources(this.labelFillPreview, "labelFillPreview");
            this.labelFillPreview.Name = "labelFillPreview";
            // 
            // labelLinePreview
            // 
            resources.ApplyResources(this.labelLinePreview, "labelLinePreview");
            this.labelLinePreview.Name = "labelLinePreview";
            // 
            // SizeGroup
            // 
            this.SizeGroup.Controls.Add(this.KeepHeightOrientRadioButton);
            this.SizeGroup.Controls.Add(this.KeepWidthOrientRadioButton);
            this.SizeGroup.Controls.Add(this.KeepAspectRatioCheckBox);
            this.SizeGroup.Controls.Add(this.HeightLabel);
            this.SizeGroup.Controls.Add(this.NumFieldAngle);
            this.SizeGroup.Controls.Add(this.WidthLabel);
            this.SizeGroup.Controls.Add(this.NumFieldHeight);
            this.SizeGroup.Controls.Add(this.NumFieldWidth);
            this.SizeGroup.Controls.Add(this.label2);
            resources.ApplyResources(this.SizeGroup, "SizeGroup");
            this.SizeGroup.Name = "SizeGroup";
            this.SizeGroup.TabStop = false;
            // 
            // KeepHeightOrientRadioButton
            // 
            resources.ApplyResources(this.KeepHeightOrientRadioButton, "KeepHeightOrientRadioButton");
            this.KeepHeightOrientRadioButton.Name = "KeepHeightOrientRadioButton";
            this.KeepHeightOrientRadioButton.TabStop = true;
            this.KeepHeightOrientRadioButton.UseVisualStyleBackColor = true;
            this.KeepHeightOrientRadioButton.CheckedChanged += new System.EventHandler(this.OnHeightAspectRadioButtonCheckedChanged);
            // 
            // KeepWidthOrientRadioButton
            // 
            resources.ApplyResources(this.KeepWidthOrientRadioButton, "KeepWidthOrientRadioButton");
            this.KeepWidthOrientRadioButton.Name = "KeepWidthOrientRadioButton";
            this.KeepWidthOrientRadioButton.TabStop = true;
            this.KeepWidthOrientRadioButton.UseVisualStyleBackColor = true;
            this.KeepWidthOrientRadioButton.CheckedChanged += new System.EventHandler(this.OnWidthAspectRadioButtonCheckedChanged);
            // 
            // KeepAspectRatioCheckBox
            // 
            resources.ApplyResources(this.KeepAspectRatioCheckBox, "KeepAspectRatioCheckBox");
            this.KeepAspectRatioCheckBox.Name = "KeepAspectRatioCheckBox";
            this.KeepAspectRatioCheckBox.UseVisualStyleBackColor = true;
            // 
            // HeightLabel
            // 
            resources.ApplyResources(this.HeightLabel, "HeightLabel");
            this.HeightLabel.Name = "HeightLabel";
            // 
            // NumFieldAngle
            // 
            this.NumFieldAngle.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.NumFieldAngle, "NumFieldAngle");
            this.NumFieldAngle.MaxValue = 6.2831853071795862;
            this.NumFieldAngle.MinValue = -6.2831853071795862;
            this.NumFieldAngle.Name = "NumFieldAngle";
            this.NumFieldAngle.Value = 1;
            this.NumFieldAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
            // 
            // WidthLabel
            // 
            resources.ApplyResources(this.WidthLabel, "WidthLabel");
            this.WidthLabel.Name = "WidthLabel";
            // 
            // NumFieldHeight
            // 
            this.NumFieldHeight.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.NumFieldHeight, "NumFieldHeight");
            this.NumFieldHeight.Name = "NumFieldHeight";
            this.NumFieldHeight.Value = 1;
            this.NumFieldHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // NumFieldWidth
            // 
            this.NumFieldWidth.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.NumFieldWidth, "NumFieldWidth");
            this.NumFieldWidth.Name = "NumFieldWidth";
            this.NumFieldWidth.Value = 1;
            this.NumFieldWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // Image2DPropertyPage
            // 
            this.Controls.Add(this.SizeGroup);
            this.Controls.Add(this.LineProperties);
            this.Name = "hatchLinkPropertyPage";
            resources.ApplyResources(this, "$this");
            this.LineProperties.ResumeLayout(false);
            this.SizeGroup.ResumeLayout(false);
            this.SizeGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.NumFieldAngle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumFieldHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumFieldWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
