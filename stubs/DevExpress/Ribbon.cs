// Stand-in for DevExpress.XtraBars.Ribbon: the ribbon control shows its pages as tabs, each group a box of buttons.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Ribbon
{
    public enum RibbonControlColorScheme { Default, Yellow, Blue, Green, Orange, Purple, DarkBlue }
    public enum ReduceOperationBehavior { Single, UntilAvailable }
    public enum ReduceOperationType { LargeButtons, SmallButtonsWithText, ButtonGroups, Gallery, CollapseGroup }
    public enum RibbonControlStyle { Default, Office2007, Office2010, Office2013, Office2019 }

    public class RibbonItemStylesHolder { }
    public class AppearanceOptions { public bool UseBackColor { get; set; } }
    public class CategoryAppearance { public Color BackColor { get; set; } public AppearanceOptions Options { get; } = new AppearanceOptions(); }
    public class GalleryItemGroupCollection : List<GalleryItemGroup> { public new void AddRange(IEnumerable<GalleryItemGroup> g) { base.AddRange(g); } }
    public class RibbonGallery
    {
        public GalleryItemGroupCollection Groups { get; } = new GalleryItemGroupCollection();
        public int ColumnCount { get; set; }
        public int RowCount { get; set; }
        public bool ShowItemText { get; set; }
        public Size ImageSize { get; set; }
        public bool AllowHoverImages { get; set; }
        public Utils.DefaultBoolean ShowGroupCaption { get; set; }
    }

    public class ReduceOperation
    {
        public ReduceOperationBehavior Behavior { get; set; }
        public RibbonPageGroup Group { get; set; }
        public ReduceOperationType Operation { get; set; }
        public string GroupName { get; set; }
        public int ItemLinkIndex { get; set; }
        public int ItemLinksCount { get; set; }
        public RibbonPage Page { get; set; }
    }

    public class GalleryItemGroup
    {
        public string Caption { get; set; }
        public string Name { get; set; }
    }

    public class RibbonGalleryBarItem : BarItem
    {
        public RibbonGallery Gallery { get; } = new RibbonGallery();
        public RibbonGallery PopupGallery { get; set; } = new RibbonGallery();
        public BarButtonItem NewItemLink { get; set; }
        public BarButtonItem ModifyItemLink { get; set; }
        public BarButtonItem DeleteItemLink { get; set; }
        public object CurrentItem { get; set; }
    }

    public class RibbonPageGroup : Component
    {
        public string Name { get; set; }
        public string Text { get; set; } = "";
        public bool Visible { get; set; } = true;
        public bool CaptionButtonVisible { get; set; }
        public bool AllowTextClipping { get; set; }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
    }

    public class RibbonPageGroupCollection : List<RibbonPageGroup>
    {
        public new void AddRange(IEnumerable<RibbonPageGroup> groups) { base.AddRange(groups); }
    }

    public class RibbonPage : Component
    {
        public string Name { get; set; }
        public string Text { get; set; } = "";
        public bool Visible { get; set; } = true;
        public RibbonPageGroupCollection Groups { get; } = new RibbonPageGroupCollection();
        public List<ReduceOperation> ReduceOperations { get; } = new List<ReduceOperation>();
    }

    public class RibbonPageCollection : List<RibbonPage>
    {
        public new void AddRange(IEnumerable<RibbonPage> pages) { base.AddRange(pages); }
    }

    public class RibbonPageCategory : Component
    {
        public string Name { get; set; }
        public string Text { get; set; } = "";
        public Color Color { get; set; }
        public bool Visible { get; set; }
        public object Control { get; set; }
        public DevExpress.XtraBars.Ribbon.CategoryAppearance Appearance { get; } = new CategoryAppearance();
        public RibbonPageCollection Pages { get; } = new RibbonPageCollection();
    }

    public class RibbonPageCategoryCollection : List<RibbonPageCategory>
    {
        public new void AddRange(IEnumerable<RibbonPageCategory> c) { base.AddRange(c); }
    }

    public enum RibbonShowApplicationButton { Default, True, False }
    public class RibbonRepositoryItems : List<DevExpress.XtraEditors.Repository.RepositoryItem>
    {
        public new void AddRange(IEnumerable<DevExpress.XtraEditors.Repository.RepositoryItem> items) { base.AddRange(items); }
    }

    public class RibbonBarItems : List<BarItem>
    {
        public new void AddRange(IEnumerable<BarItem> items) { base.AddRange(items); }
    }

    /// <summary>A ribbon: the pages (and those of visible categories) as tabs; each group a box with one button per link.</summary>
    public class RibbonControl : Control, ISupportInitialize
    {
        private TabControl tabs;
        public RibbonControl() { Dock = DockStyle.Top; Height = 140; }
        public RibbonPageCollection Pages { get; } = new RibbonPageCollection();
        public RibbonPageCategoryCollection PageCategories { get; } = new RibbonPageCategoryCollection();
        public RibbonBarItems Items { get; } = new RibbonBarItems();
        public int MaxItemId { get; set; }
        public RibbonControlColorScheme ColorScheme { get; set; }
        public RibbonControlStyle RibbonStyle { get; set; }
        public bool ExpandCollapseItemVisible { get; set; } = true;
        public Control ApplicationButtonDropDownControl { get; set; }
        public object ApplicationButtonText { get; set; }
        public Utils.DefaultBoolean ShowExpandCollapseButton { get; set; }
        public bool ShowToolbarCustomizeItem { get; set; }
        public bool ToolbarLocation { get; set; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public BarButtonItem ExpandCollapseItem { get; } = new BarButtonItem();
        public BarItem SearchEditItem { get; } = new BarItem();
        public RibbonRepositoryItems RepositoryItems { get; } = new RibbonRepositoryItems();
        public BarItemLinkCollection PageHeaderItemLinks { get; } = new BarItemLinkCollection();
        public RibbonShowApplicationButton ShowApplicationButton { get; set; }
        public void BeginInit() { }
        /// <summary>
        /// Rebuild runs only here and when the handle is created. Pages, groups or links added
        /// after the handle exists show only after a further EndInit. The DevExpress ribbon updates
        /// at once.
        /// </summary>
        public void EndInit() { if (IsHandleCreated) Rebuild(); }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); Rebuild(); }

        private void Rebuild()
        {
            SuspendLayout();
            Controls.Clear();
            tabs = new TabControl { Dock = DockStyle.Fill };
            var pages = new List<RibbonPage>(Pages);
            foreach (var c in PageCategories) if (c.Visible) pages.AddRange(c.Pages);
            foreach (var p in pages)
            {
                if (!p.Visible) continue;
                var tp = new TabPage(p.Text);
                var flow = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true };
                foreach (var g in p.Groups)
                {
                    if (!g.Visible) continue;
                    var box = new GroupBox { Text = g.Text, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink };
                    var inner = new FlowLayoutPanel { Dock = DockStyle.Fill, AutoSize = true, WrapContents = true, FlowDirection = FlowDirection.TopDown, MaximumSize = new Size(0, 90) };
                    foreach (var l in g.ItemLinks) AddButtons(inner, l.Item);
                    box.Controls.Add(inner);
                    flow.Controls.Add(box);
                }
                tp.Controls.Add(flow);
                tabs.TabPages.Add(tp);
            }
            Controls.Add(tabs);
            ResumeLayout();
        }

        private static void AddButtons(Control target, BarItem item)
        {
            if (item == null) return;
            if (item is BarButtonGroup group) { foreach (var l in group.ItemLinks) AddButtons(target, l.Item); return; }
            // A gallery item becomes a plain button with its caption, not a gallery.
            // PageHeaderItemLinks, Items not placed in a group, and the application button are not
            // shown at all, while DevExpress displays each of them.
            var text = string.IsNullOrEmpty(item.Caption) ? item.Name : item.Caption;
            // Enabled and Image are read only while building, and LargeImage and SvgImage are
            // ignored. A later change to Enabled on the item doesn't reach the button, unlike
            // DevExpress, which redraws the item.
            var b = new Button { Text = text, AutoSize = true, Enabled = item.Enabled, Image = item.ImageOptions.Image, TextImageRelation = TextImageRelation.ImageBeforeText, FlatStyle = FlatStyle.Flat };
            b.FlatAppearance.BorderSize = 0;
            b.Click += (s, e) => item.PerformClick();
            target.Controls.Add(b);
        }
    }

    public class BackstageViewControlItemCollecton : List<BackstageViewTabItem> { }

    public class BackstageViewTabItem : Component
    {
        public string Name { get; set; }
        public string Caption { get; set; }
        public BackstageViewClientControl ContentControl { get; set; }
        public bool Selected { get; set; }
    }

    public class BackstageViewClientControl : Panel { }

    /// <summary>The backstage view of the application button; shown only when opened, so it stays hidden.</summary>
    public class BackstageViewControl : Panel, ISupportInitialize
    {
        public BackstageViewControl() { Visible = false; }
        public BackstageViewControlItemCollecton Items { get; } = new BackstageViewControlItemCollecton();
        public RibbonControl OwnerControl { get; set; }
        public bool VisibleInDesignTime { get; set; }
        /// <summary>
        /// SelectedTabIndex and each item's Selected are only stored and never pick a
        /// ContentControl to show. In DevExpress they pick the shown tab.
        /// </summary>
        public int SelectedTabIndex { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
