// Stand-in for Infragistics.Win.Misc (group box, panel): real Windows Forms containers, only the members the callers use.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum GroupBoxHeaderPosition { Default, TopOnBorder, TopInsideBorder, TopOutsideBorder, TopLeft, BottomOnBorder }
    public enum GroupBoxViewStyle { Default, Office2003, Office2007, Office2010, XP, VisualStudio2005 }

    /// <summary>A group box with a header text; header position and view style are kept, the plain frame is drawn.</summary>
    public class UltraGroupBox : GroupBox, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public GroupBoxHeaderPosition HeaderPosition { get; set; }
        public GroupBoxViewStyle ViewStyle { get; set; }
        public GroupBoxBorderStyle BorderStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public bool SupportThemes { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public Appearance ContentAreaAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
    }

    /// <summary>A panel; its client area is the panel itself.</summary>
    public class UltraPanel : Panel
    {
        public Panel ClientArea { get { return this; } }
        public Appearance Appearance { get; set; } = new Appearance();
        public new UIElementBorderStyle BorderStyle
        {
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
            get { return base.BorderStyle == System.Windows.Forms.BorderStyle.None ? UIElementBorderStyle.None : UIElementBorderStyle.Solid; }
            set { base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        public Color BorderShadowColor { get; set; }
        public Color ImageTransparentColor { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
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
            set { scale = value; SizeMode = value == ScaleImage.Never ? PictureBoxSizeMode.CenterImage : PictureBoxSizeMode.Zoom; }
        }
    }
}
