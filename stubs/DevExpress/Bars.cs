// Stand-in for DevExpress.XtraBars (bar items, ribbon, backstage view): the ribbon shows its pages as tabs whose
// groups hold one button per item link; a click raises the item's ItemClick.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
}

namespace DevExpress.Utils.Svg
{
    public class SvgImage { }
}

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, Skin }
    public enum SkinStyle { Office2010Silver, Office2013, Office2016Colorful, Office2019Colorful }

    /// <summary>The look of the controls; the stand-in keeps the plain Windows Forms look.</summary>
    public class UserLookAndFeel
    {
        public static UserLookAndFeel Default { get; } = new UserLookAndFeel();
        public LookAndFeelStyle Style { get; set; }
        public string SkinName { get; set; } = "";
        public bool UseDefaultLookAndFeel { get; set; } = true;
        public void SetSkinStyle(SkinStyle skin) { SkinName = skin.ToString(); }
        public void SetSkinStyle(string skin) { SkinName = skin; }
    }
}

namespace DevExpress.Office
{
    public enum DocumentUnit { Document, Inch, Millimeter, Centimeter, Point }
}

namespace DevExpress.XtraBars
{
    public enum BarItemPaintStyle { Standard, Caption, CaptionInMenu, CaptionGlyph }
    public enum CheckBoxVisibility { None, BeforeText, AfterText }
    [Flags] public enum BarLinkUserDefines { None = 0, Caption = 1, PaintStyle = 2, KeyTip = 4 }
    public enum RibbonItemStyles { Default = 0, Large = 1, SmallWithText = 2, SmallWithoutText = 4, All = 7 }

    public class BarItemImageOptions
    {
        public Image Image { get; set; }
        public Image LargeImage { get; set; }
        public int ImageIndex { get; set; } = -1;
        public int LargeImageIndex { get; set; } = -1;
        public Utils.Svg.SvgImage SvgImage { get; set; }
    }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; }
        public BarItemLink Link { get; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    /// <summary>An item of bars and ribbons.</summary>
    public class BarItem : Component
    {
        public string Name { get; set; }
        public int Id { get; set; }
        public string Caption { get; set; } = "";
        public string Hint { get; set; }
        public object Tag { get; set; }
        public bool Enabled { get; set; } = true;
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public BarItemPaintStyle PaintStyle { get; set; }
        public Ribbon.RibbonItemStylesHolder RibbonStyle { get; set; }
        public event ItemClickEventHandler ItemClick;
        /// <summary>
        /// Ribbon button clicks come here, and a BarCheckItem's Checked is never toggled. In
        /// DevExpress, clicking a check item toggles it.
        /// </summary>
        public void PerformClick() { ItemClick?.Invoke(this, new ItemClickEventArgs(this, null)); }
    }

    public class BarButtonItem : BarItem
    {
        public int OutlineLevel { get; set; }
        public string SearchTags { get; set; }
        public bool Down { get; set; }
        public BarButtonStyle ButtonStyle { get; set; }
    }
    public enum BarButtonStyle { Default, Check, DropDown, CheckDropDown }

    public class BarCheckItem : BarButtonItem
    {
        public bool Checked { get; set; }
        public CheckBoxVisibility CheckBoxVisibility { get; set; }
    }

    public class BarEditItem : BarItem
    {
        public XtraEditors.Repository.RepositoryItem Edit { get; set; }
        public object EditValue { get; set; }
        public int EditWidth { get; set; }
    }

    public class SkinDropDownButtonItem : BarButtonItem { }

    public class BarItemLink
    {
        public BarItemLink(BarItem item) { Item = item; }
        public BarItem Item { get; }
        public bool BeginGroup { get; set; }
        public string KeyTip { get; set; }
    }

    public class BarItemLinkCollection : List<BarItemLink>
    {
        public BarItemLink Add(BarItem item) { var l = new BarItemLink(item); base.Add(l); return l; }
        public BarItemLink Add(BarItem item, bool beginGroup) { var l = Add(item); l.BeginGroup = beginGroup; return l; }
        public BarItemLink Add(BarItem item, string keyTip) { var l = Add(item); l.KeyTip = keyTip; return l; }
    }

    public class LinkPersistInfo
    {
        public LinkPersistInfo() { }
        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        /// <summary>
        /// Caption, visibility, width, image, paint style and key tips are dropped; only the item
        /// and the group start are kept. DevExpress applies them to the link.
        /// </summary>
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption, bool beginGroup, bool visible, bool mostRecentlyUsed, int width, Image image, BarItemPaintStyle paintStyle, string keyTip, string dropDownKeyTip)
        { Item = item; BeginGroup = beginGroup; }
        public BarItem Item { get; set; }
        public bool BeginGroup { get; set; }
    }

    public class LinksInfo : List<LinkPersistInfo> { }

    /// <summary>An item that holds links of other items.</summary>
    public class BarLinkContainerItem : BarItem
    {
        /// <summary>
        /// Entries here are never turned into ItemLinks, so they show nowhere. DevExpress builds
        /// the container's links from them.
        /// </summary>
        public LinksInfo LinksPersistInfo { get; } = new LinksInfo();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
    }

    /// <summary>
    /// The ribbon shows a BarSubItem as a single button whose click raises only its own ItemClick.
    /// DevExpress opens a menu of its links.
    /// </summary>
    public class BarSubItem : BarLinkContainerItem { }

    public class BarButtonGroup : BarLinkContainerItem { }
}

namespace DevExpress.XtraBars.Commands.Ribbon
{
    public class ControlCommandBasedRibbonPageCategory : DevExpress.XtraBars.Ribbon.RibbonPageCategory { }
    public class ControlCommandBasedRibbonPageCategory<TControl, TCommandId> : ControlCommandBasedRibbonPageCategory
    {
        public new TControl Control { get; set; }
    }
}
