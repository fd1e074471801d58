// Stand-in for Infragistics.Win.Misc (group box, panel): real Windows Forms containers, only the members the callers use.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum GroupBoxHeaderPosition { Default, TopOnBorder, TopInsideBorder, TopOutsideBorder, TopLeft, BottomOnBorder }
    public enum GroupBoxViewStyle { Default, Office2003, Office2007, Office2010, XP, VisualStudio2005, XPExplorerBar, Office2000 }
    public enum GroupBoxCaptionAlignment { Default, Near, Center, Far }

    /// <summary>A group box with a header text; header position and view style are kept, the plain frame is drawn.</summary>
    public class UltraGroupBox : GroupBox, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public GroupBoxHeaderPosition HeaderPosition { get; set; }
        public GroupBoxViewStyle ViewStyle { get; set; }
        public GroupBoxCaptionAlignment CaptionAlignment { get; set; }
        public GroupBoxBorderStyle BorderStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public bool SupportThemes { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool UseAppStyling { get; set; }
        public Appearance ContentAreaAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        /// <summary>Kept as given; the plain frame is drawn.</summary>
        public UIElementBorderStyle HeaderBorderStyle { get; set; }
        /// <summary>The group box's own back colour.</summary>
        public System.Drawing.Color BackColorInternal { get { return BackColor; } set { BackColor = value; } }
    }

    /// <summary>A panel; its client area is the panel itself.</summary>
    public class UltraPanel : Panel
    {
        public Panel ClientArea { get { return this; } }
        public Appearance Appearance { get; set; } = new Appearance();
        public new UIElementBorderStyle BorderStyle
        {
            // Reads back only None or Solid: any style set other than None or Default is drawn as
            // a single line and read as Solid, unlike Infragistics, which keeps the style given.
            get { return base.BorderStyle == System.Windows.Forms.BorderStyle.None ? UIElementBorderStyle.None : UIElementBorderStyle.Solid; }
            set { base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
    }
}

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>A picture box whose image is an Object, as the callers set it.</summary>
    public class UltraPictureBox : PictureBox
    {
        public UltraPictureBox() { SizeMode = PictureBoxSizeMode.Zoom; }
        public new object Image
        {
            get { return base.Image; }
            set { base.Image = value as System.Drawing.Image; }
        }
        public new UIElementBorderStyle BorderStyle
        {
            // Same read-back as the panel: any style other than None or Default is drawn as a
            // single line and read as Solid.
            get { return base.BorderStyle == System.Windows.Forms.BorderStyle.None ? UIElementBorderStyle.None : UIElementBorderStyle.Solid; }
            set { base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        public Color BorderShadowColor { get; set; }
        public Color ImageTransparentColor { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool UseAppStyling { get; set; }
        private Appearance appearance = new Appearance();
        public Appearance Appearance
        {
            get { return appearance; }
            set { appearance = value ?? new Appearance(); if (appearance.Image is System.Drawing.Image img) base.Image = img; }
        }
        public Color BackColorInternal { get { return BackColor; } set { BackColor = value; } }
        private ScaleImage scale = ScaleImage.OnlyWhenNeeded;
        public ScaleImage ScaleImage
        {
            get { return scale; }
            set { scale = value; ApplySizeMode(); }
        }
        private bool maintainAspectRatio = true;
        /// <summary>Scaled images keep their proportions (zoom) or fill the box (stretch).</summary>
        public bool MaintainAspectRatio
        {
            get { return maintainAspectRatio; }
            set { maintainAspectRatio = value; ApplySizeMode(); }
        }
        private void ApplySizeMode()
        {
            SizeMode = scale == ScaleImage.Never ? PictureBoxSizeMode.CenterImage
                : maintainAspectRatio ? PictureBoxSizeMode.Zoom : PictureBoxSizeMode.StretchImage;
        }
        private System.Drawing.Image defaultImage;
        /// <summary>The image painted, fitted and centred, while Image is null.</summary>
        public System.Drawing.Image DefaultImage
        {
            get { return defaultImage; }
            set { defaultImage = value; Invalidate(); }
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (base.Image != null || defaultImage == null || defaultImage.Width == 0 || defaultImage.Height == 0) return;
            Rectangle c = ClientRectangle;
            float f = System.Math.Min(1f, System.Math.Min((float)c.Width / defaultImage.Width, (float)c.Height / defaultImage.Height));
            int w = (int)(defaultImage.Width * f), h = (int)(defaultImage.Height * f);
            e.Graphics.DrawImage(defaultImage, c.X + (c.Width - w) / 2, c.Y + (c.Height - h) / 2, w, h);
        }
    }
}
