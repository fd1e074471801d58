namespace Brivelin.CyGUI.Base {
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Drawing.Drawing2D;
    using System.Resources;
    using System.Windows.Forms;

    /// <summary>
    /// Header bar for dialog pages with a horizontal gradient background and text.
    /// </summary>
    public class CyPageHeader : Control {
        private System.ComponentModel.Container components = null;

        private Color startColor;
        private Color endColor;
        private LinearGradientBrush backgroundBrush;
        private Rectangle gradientRectangle;
        private RectangleF textRectangle;

        public CyPageHeader() {
            InitializeComponent();

            // Initialize 
            textRectangle = new RectangleF(0, 0, 1, 1);
            // The gradient runs left to right from the darker blue start colour to the pale end
            // colour.
            startColor = Color.FromArgb(140, 170, 200);
            endColor = Color.FromArgb(228, 238, 248);
            this.ForeColor = Color.FromArgb(0, 0, 100);
            CreateBrush();
        }

        /// <summary>
        /// The gradient brush holds a GDI+ handle that the control owns, so it is released here
        /// before the base disposal.
        /// </summary>
        protected override void Dispose(bool isDisposing) {
            if (backgroundBrush != null) {
                backgroundBrush.Dispose();
            }
            base.Dispose(isDisposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.Size = new System.Drawing.Size(276, 20);
            Font = new Font("MS Sans Serif", 8.0f);
        }
        #endregion

        #region Overridden Control Methods - Paint, PaintBackground, OnResize
        protected override void OnPaintBackground(PaintEventArgs e) {
            // Don't do anything
        }

        /// <summary>
        /// Painting fills the whole client area with the gradient, so skipping the default
        /// background erase avoids a flicker of the back colour before each paint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e) {
            // Draw gradient fill
            e.Graphics.FillRectangle(backgroundBrush, 0, 0, Width, Height);

            // Draw the text
            using (SolidBrush textBrush = new SolidBrush(ForeColor)) {
                e.Graphics.DrawString(Text, Font, textBrush, textRectangle);
            }
        }

        /// <summary>
        /// The gradient brush is sized to the control, so it must be rebuilt on every resize or the
        /// gradient would stop short of (or repeat past) the new width.
        /// </summary>
        protected override void OnResize(EventArgs e) {
            base.OnResize(e);

            // Redraw control automatically when resized
            Invalidate(ClientRectangle, false);

            // Recreate the background brush
            CreateBrush();
        }

        // Change control when new text supplied
        protected override void OnTextChanged(EventArgs e) {
            // Repainting at once rather than waiting for the next paint message shows new text
            // immediately; base.OnTextChanged is called so TextChanged subscribers are raised.
            base.OnTextChanged(e);
            Invalidate(ClientRectangle, false);
            Update();
        }
        #endregion

        #region Local methods
        // Create the background brush
        protected void CreateBrush() {
            // Create rect for gradient
            textRectangle = new RectangleF(0,0, Width, Height);
            gradientRectangle = new Rectangle(0, 0, Width, Height);

            // Each rebuild replaces the brush; the old one is disposed first so repeated resizes
            // do not leak GDI+ handles.
            if (backgroundBrush != null) {
                backgroundBrush.Dispose();
            }

            // Create new gradient fill brush
            backgroundBrush = new LinearGradientBrush(gradientRectangle, startColor, endColor, LinearGradientMode.Horizontal);
        }
        #endregion
    }
}
