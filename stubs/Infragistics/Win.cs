// Stand-in for Infragistics.Win (appearance, enums, shared helpers): only the members the callers use.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum UIElementBorderStyle { Default, None, Solid, Inset, InsetSoft, Raised, RaisedSoft, Rounded1, Rounded4, RoundedSolid, Dotted, Dashed, TwoColor, Rounded4Thick, Etched }
    public enum ScaleImage { Never, OnlyWhenNeeded, Always }
    public enum ToolTipDisplayStyle { Default, Standard, BalloonTip, Office2007 }
    public enum ToolTipImage { Default, None, Info, Warning, Error, Custom }
    public enum HAlign { Default, Left, Center, Right }
    public enum EmbeddableElementDisplayStyle { Default, Standard, Office2000, OfficeXP, Office2003, VisualStudio2005, Office2007, WindowsVista, ScenicRibbon, Office2010, Office2013 }
    /// <summary>An item a drop-down button shows (the popup control container).</summary>
    public interface IPopupItem { }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum Alpha { Default, UseAlphaLevel, Opaque, Transparent }

    /// <summary>Look of an element: colours and image. The image may be an Image, or a key/index into an image list.</summary>
    public partial class Appearance
    {
        public Appearance() { }
        public Appearance(string key) { Key = key; }
        public string Key { get; set; }
        /// <summary>Names the sub-objects (e.g. "Font") whose localized resources the designer applies; kept as given.</summary>
        public string ForceApplyResources { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color BackColor2 { get; set; } = Color.Empty;
        /// <summary>Kept as given; the stand-in draws BackColor as is.</summary>
        public Alpha BackColorAlpha { get; set; }
        public Color BackColorDisabled { get; set; } = Color.Empty;
        public Color BackColorDisabled2 { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
        public Color BorderColor2 { get; set; } = Color.Empty;
        public object Image { get; set; }
        public HAlign TextHAlign { get; set; }
        public string TextHAlignAsString { get { return TextHAlign.ToString(); } set { TextHAlign = (HAlign)Enum.Parse(typeof(HAlign), value); } }
        public VAlign TextVAlign { get; set; }
        public string TextVAlignAsString { get { return TextVAlign.ToString(); } set { TextVAlign = (VAlign)Enum.Parse(typeof(VAlign), value); } }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public GradientAlignment BackGradientAlignment { get; set; }
        public FontData FontData { get; } = new FontData();
        public AppearanceOptions Options { get; } = new AppearanceOptions();

        /// <summary>The image as a bitmap: an Image as is, a key or index looked up in the image list given.</summary>
        public Image GetImage(ImageList list)
        {
            if (Image is Image img) return img;
            if (list == null || Image == null) return null;
            if (Image is string key) return list.Images.ContainsKey(key) ? list.Images[key] : null;
            if (Image is int i) return i >= 0 && i < list.Images.Count ? list.Images[i] : null;
            return null;
        }
    }

    public class AppearanceOptions
    {
        public bool UseBackColor { get; set; }
        public bool UseForeColor { get; set; }
    }

    public class FontData
    {
        public DefaultableBoolean Bold { get; set; }
        public DefaultableBoolean Italic { get; set; }
        public string Name { get; set; }
        public float SizeInPoints { get; set; }
        /// <summary>Bold as text ("True", "False" or "Default"), as designer resources give it.</summary>
        public string BoldAsString
        {
            get { return Bold.ToString(); }
            set { DefaultableBoolean b; Bold = Enum.TryParse(value, true, out b) ? b : DefaultableBoolean.Default; }
        }
    }

    /// <summary>A part of a control for hit tests; GetAncestor walks up to the first element of a type.</summary>
    public class UIElement
    {
        public UIElement(UIElement parent) { Parent = parent; }
        public UIElement Parent { get; }
        public virtual UIElement ElementFromPoint(Point point) { return this; }
        public UIElement GetAncestor(Type type)
        {
            for (UIElement e = this; e != null; e = e.Parent)
                if (type.IsInstanceOfType(e)) return e;
            return null;
        }
    }

    public class AppearancesCollection : List<Appearance> { }
}

namespace Infragistics.Win.AppStyling
{
    /// <summary>Application styling: the stand-in has no style libraries, so loading one keeps the plain look.</summary>
    public static class StyleManager
    {
        public static bool Load(string fileName) { return false; }
        public static bool Load(System.IO.Stream stream) { return false; }
    }
}

namespace Infragistics.Win.AppStyling.Runtime
{
    public class InboxControlStyleSettings
    {
        public InboxControlStyleSettings(DefaultableBoolean enabled) { Enabled = enabled; }
        public DefaultableBoolean Enabled { get; }
    }

    /// <summary>Keeps the style settings given per control; the plain Windows Forms look stays.</summary>
    public class InboxControlStyler : Component, ISupportInitialize
    {
        private readonly Dictionary<Control, InboxControlStyleSettings> settings = new Dictionary<Control, InboxControlStyleSettings>();
        public InboxControlStyler() { }
        public InboxControlStyler(IContainer container) { container?.Add(this); }
        public void SetStyleSettings(Control control, InboxControlStyleSettings value) { settings[control] = value; }
        public InboxControlStyleSettings GetStyleSettings(Control control) { settings.TryGetValue(control, out var s); return s; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
