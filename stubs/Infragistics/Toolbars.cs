// Stand-in for Infragistics.Win.UltraWinToolbars: tools, ribbon tabs and groups, and an application menu, shown with
// Windows Forms controls (a tab control of button groups and a drop-down menu) in the top dock area; without a
// ribbon, the classic toolbars show there as tool strips, one a docked row.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>
    /// Unlike the library, which draws its own toolbars, menus and ribbon, this stub throws away
    /// and rebuilds ordinary Windows Forms controls on each refresh. Caption, visibility and
    /// collection setters call the manager's RequestRefresh, which asks each attached dock area to
    /// rebuild. A dock area posts at most one pending rebuild through BeginInvoke, or waits until
    /// its handle is created. A placed tool takes its shared properties, image and kind from the
    /// manager's tool of the same key, when one exists.
    /// </summary>
    public enum DockedPosition { Top, Bottom, Left, Right, Floating }
    public enum MenuAnimationStyle { None, Random, Unfold, Slide, Fade, Default }
    public enum RibbonDisplayMode { Default, ShowCaptionAndDescriptionOnToolsWhereAppropriate }
    public enum RibbonToolSize { Default, ImageOnly, Normal, Large }
    public enum ToolDisplayStyle { Default, ImageOnlyOnToolbars, TextOnlyAlways, TextOnlyInMenus, ImageAndText, ImageAndTextOnLeft }
    public enum RuntimeCustomizationOptions { Default, None, AllowAll }
    public enum ToolbarStyle { Default, Office2000, OfficeXP, Office2003, VisualStudio2005, Office2007, Office2010, Office2013, WindowsVista }

    public class AppearancesHolder
    {
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance AppearanceOnToolbar { get; set; }
    }

    /// <summary>The appearances a tool's properties hold, shared or of one instance.</summary>
    public class ToolPropsBase
    {
        public AppearancesHolder AppearancesSmall { get; } = new AppearancesHolder();
        public AppearancesHolder AppearancesLarge { get; } = new AppearancesHolder();
    }

    /// <summary>What all instances of one tool (one key) share.</summary>
    public class SharedProps : ToolPropsBase
    {
        internal ToolBase Root;
        private string caption = "";
        private bool visible = true, enabled = true;
        public string Caption { get { return caption; } set { caption = value ?? ""; Changed(); } }
        public bool Visible { get { return visible; } set { visible = value; Changed(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Changed(); } }
        public string ToolTipText { get; set; }
        public string CustomizerCaption { get; set; }
        public int Width { get; set; }
        public int MinWidth { get; set; }
        public int MaxWidth { get; set; }
        public string StatusText { get; set; }
        public string Category { get; set; }
        public ToolDisplayStyle DisplayStyle { get; set; }
        public Shortcut Shortcut { get; set; }
        private void Changed() { Root?.Manager?.RequestRefresh(); }
    }

    /// <summary>What one placing of a tool has of its own.</summary>
    public class InstanceProps
    {
        public bool IsFirstInGroup { get; set; }
        public RibbonToolSize MinimumSizeOnRibbon { get; set; }
        public RibbonToolSize PreferredSizeOnRibbon { get; set; }
        public RibbonToolSize MaximumSizeOnRibbon { get; set; }
        /// <summary>
        /// Caption and the three ribbon sizes are never read: every placing shows the shared
        /// caption, and every ribbon tool is a large button. In the library, an instance caption
        /// overrides the shared one, and the sizes choose between small, normal and large.
        /// </summary>
        public string Caption { get; set; }
        public DefaultableBoolean Visible { get; set; }
        public int Width { get; set; }
    }

    /// <summary>A tool. Placings of a tool carry its key; their shared properties are those of the tool of that key
    /// in the manager's Tools.</summary>
    public partial class ToolBase
    {
        private readonly SharedProps own = new SharedProps();
        internal UltraToolbarsManager Manager;
        public ToolBase() { own.Root = this; }
        public ToolBase(string key) : this() { Key = key; }
        public string Key { get; set; }
        public object Tag { get; set; }
        public string ForceApplyResources { get; set; }
        public InstanceProps InstanceProps { get; } = new InstanceProps();
        public SharedProps SharedPropsInternal { get { return own; } }
        public SharedProps SharedProps
        {
            get
            {
                var root = Manager?.Tools[Key];
                return root != null && root != this ? root.own : own;
            }
        }
        public virtual bool Checked { get; set; }
    }

    public class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key) { }
    }

    public partial class StateButtonTool : ButtonTool
    {
        public StateButtonTool(string key) : base(key) { }
        public StateButtonTool(string key, string optionSetKey) : base(key) { OptionSetKey = optionSetKey; }
        /// <summary>The option set the button belongs to; checking it unchecks the others of that set.</summary>
        public string OptionSetKey { get; set; }
        public override bool Checked
        {
            get { return base.Checked; }
            set
            {
                base.Checked = value;
                if (value && !string.IsNullOrEmpty(OptionSetKey) && Manager != null)
                    foreach (var t in Manager.Tools)
                        if (t != this && t is StateButtonTool other && other.OptionSetKey == OptionSetKey) other.Checked = false;
                Manager?.RequestRefresh();
            }
        }
    }

    /// <summary>A group of state buttons of which one at most is checked.</summary>
    public class OptionSet
    {
        public OptionSet(string key) { Key = key; }
        public string Key { get; }
        /// <summary>
        /// AllowAllUp is never read, and the OptionSets list is not consulted, so clicking a
        /// checked state button always unchecks it. The library keeps one button checked when
        /// AllowAllUp is false.
        /// </summary>
        public bool AllowAllUp { get; set; } = true;
    }

    /// <summary>A text field on a toolbar; here shown as its caption.</summary>
    public class TextBoxTool : LabelTool
    {
        /// <summary>
        /// Because it is a LabelTool, it is built as a read-only ToolStripLabel, whereas the
        /// library's text box tool takes typed input.
        /// </summary>
        public TextBoxTool(string key) : base(key) { }
    }

    public class LabelTool : ToolBase
    {
        public LabelTool(string key) : base(key) { }
    }

    /// <summary>A tool that shows a control of the form on the toolbar.</summary>
    public class ControlContainerTool : ToolBase
    {
        public ControlContainerTool(string key) : base(key) { }
        public Control Control { get; set; }
    }

    public partial class PopupMenuTool : ToolBase
    {
        public PopupMenuTool(string key) : base(key) { Tools = new ToolsCollection(() => Manager); }
        public ToolsCollection Tools { get; }
    }

    /// <summary>Tools by index or key.</summary>
    public partial class ToolsCollection : ToolsCollectionBase
    {
        private readonly Func<UltraToolbarsManager> manager;
        public ToolsCollection(Func<UltraToolbarsManager> manager) { this.manager = manager; }
        public ToolBase this[string key] { get { return Find(t => t.Key == key); } }
        public new int Add(ToolBase tool) { tool.Manager = tool.Manager ?? manager(); base.Add(tool); manager()?.RequestRefresh(); return Count - 1; }
        /// <summary>
        /// The manager's tool itself is placed, not a new instance as the library makes, so
        /// placings added this way share the root's InstanceProps.
        /// </summary>
        public ToolBase AddTool(string key) { var m = manager(); var root = m?.Tools[key]; if (root != null) Add(root); return root; }
        public new void AddRange(IEnumerable<ToolBase> tools) { foreach (var t in tools) Add(t); }
        public bool Exists(string key) { return this[key] != null; }
    }

    public class RibbonGroup
    {
        private string caption = "";
        private bool visible = true;
        internal UltraToolbarsManager Manager;
        public RibbonGroup() { Tools = new ToolsCollection(() => Manager); }
        public RibbonGroup(string key) : this() { Key = key; }
        public RibbonGroup(string key, string caption) : this(key) { this.caption = caption ?? ""; }
        public string Key { get; set; }
        public string Caption { get { return caption; } set { caption = value ?? ""; Manager?.RequestRefresh(); } }
        public bool Visible { get { return visible; } set { visible = value; Manager?.RequestRefresh(); } }
        public ToolsCollection Tools { get; }
    }

    public class RibbonGroupCollection : List<RibbonGroup>
    {
        internal UltraToolbarsManager Manager;
        public RibbonGroup this[string key] { get { return Find(g => g.Key == key); } }
        public new void Add(RibbonGroup g) { g.Manager = Manager; base.Add(g); }
        public new void AddRange(IEnumerable<RibbonGroup> groups) { foreach (var g in groups) Add(g); }
    }

    public class RibbonTab
    {
        private string caption = "";
        private bool visible = true;
        internal UltraToolbarsManager Manager;
        public RibbonTab() { }
        public RibbonTab(string key) { Key = key; }
        public RibbonTab(string key, string caption) : this(key) { this.caption = caption ?? ""; }
        public string Key { get; set; }
        public string Caption { get { return caption; } set { caption = value ?? ""; Manager?.RequestRefresh(); } }
        public bool Visible { get { return visible; } set { visible = value; Manager?.RequestRefresh(); } }
        public RibbonGroupCollection Groups { get; } = new RibbonGroupCollection();
    }

    public class RibbonTabCollection : List<RibbonTab>
    {
        internal UltraToolbarsManager Manager;
        public RibbonTab this[string key] { get { return Find(t => t.Key == key); } }
        public new void Add(RibbonTab t) { t.Manager = Manager; t.Groups.Manager = Manager; foreach (var g in t.Groups) g.Manager = Manager; base.Add(t); Manager?.RequestRefresh(); }
        public new void AddRange(IEnumerable<RibbonTab> tabs) { foreach (var t in tabs) Add(t); }
    }

    public class ToolArea
    {
        public ToolArea(Func<UltraToolbarsManager> manager) { NonInheritedTools = new ToolsCollection(manager); }
        public ToolsCollection NonInheritedTools { get; }
        public ToolsCollection Tools { get { return NonInheritedTools; } }
        public int MinWidth { get; set; }
    }

    public class ApplicationMenu
    {
        public ApplicationMenu(Func<UltraToolbarsManager> manager)
        {
            ToolAreaLeft = new ToolArea(manager);
            ToolAreaRight = new ToolArea(manager);
            FooterToolbar = new ToolArea(manager);
        }
        public ToolArea ToolAreaLeft { get; }
        public ToolArea ToolAreaRight { get; }
        public ToolArea FooterToolbar { get; }
    }

    public class Ribbon
    {
        private bool visible;
        private readonly UltraToolbarsManager manager;
        internal Ribbon(UltraToolbarsManager manager)
        {
            this.manager = manager;
            NonInheritedRibbonTabs = new RibbonTabCollection { Manager = manager };
            ApplicationMenu = new ApplicationMenu(() => manager);
        }
        public bool Visible { get { return visible; } set { visible = value; manager.RequestRefresh(); } }
        public RibbonTabCollection NonInheritedRibbonTabs { get; }
        public RibbonTabCollection Tabs { get { return NonInheritedRibbonTabs; } }
        public ApplicationMenu ApplicationMenu { get; }
        public Image ApplicationMenuButtonImage { get; set; }
        public RibbonDisplayMode DisplayMode { get; set; }
        public string Caption { get; set; }
        /// <summary>
        /// SelectedTab is only stored: a rebuild keeps the previously selected page by index and
        /// never reads it, while in the library setting it selects that tab.
        /// </summary>
        public RibbonTab SelectedTab { get; set; }
    }

    /// <summary>A classic toolbar: its tools in a row, placed by docked row and column.</summary>
    public partial class UltraToolbar : UltraToolbarBase
    {
        private bool visible = true;
        internal UltraToolbarsManager Manager;
        public UltraToolbar(string key) { Key = key; Tools = new ToolsCollection(() => Manager); }
        public string Key { get; set; }
        public string Text { get; set; }
        public int DockedColumn { get; set; }
        public int DockedRow { get; set; }
        public bool IsMainMenuBar { get; set; }
        public bool IsStockToolbar { get; set; }
        public bool Visible { get { return visible; } set { visible = value; Manager?.RequestRefresh(); } }
        public override ToolsCollection Tools { get; }
        public ToolsCollection NonInheritedTools { get { return Tools; } }
        public ToolbarSettings Settings { get; } = new ToolbarSettings();
    }

    public class ToolbarsCollection : List<UltraToolbar>
    {
        internal UltraToolbarsManager Manager;
        public UltraToolbar this[string key] { get { return Find(t => t.Key == key); } }
        public new void Add(UltraToolbar t) { t.Manager = Manager; foreach (var tool in t.Tools) tool.Manager = tool.Manager ?? Manager; base.Add(t); Manager?.RequestRefresh(); }
        public new void AddRange(IEnumerable<UltraToolbar> toolbars) { foreach (var t in toolbars) Add(t); }
    }

    /// <summary>
    /// None of these settings is read: toolbars here never float, move to another edge or get
    /// hidden by the user, all of which the library allows.
    /// </summary>
    public class ToolbarSettings
    {
        public DefaultableBoolean AllowCustomize { get; set; }
        public DefaultableBoolean AllowDockBottom { get; set; }
        public DefaultableBoolean AllowDockLeft { get; set; }
        public DefaultableBoolean AllowDockRight { get; set; }
        public DefaultableBoolean AllowDockTop { get; set; }
        public DefaultableBoolean AllowFloating { get; set; }
        public DefaultableBoolean AllowHiding { get; set; }
    }

    public class ToolClickEventArgs : EventArgs
    {
        public ToolClickEventArgs(ToolBase tool, object listToolItem) { Tool = tool; ListToolItem = listToolItem; }
        public ToolBase Tool { get; }
        public object ListToolItem { get; }
    }
    public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);

    /// <summary>Holds the tools and the ribbon; the dock area of the top edge shows them.</summary>
    public partial class UltraToolbarsManager : Component, ISupportInitialize
    {
        private readonly List<UltraToolbarsDockArea> areas = new List<UltraToolbarsDockArea>();
        public UltraToolbarsManager() { Tools = new RootToolsCollection(() => this); Ribbon = new Ribbon(this); Toolbars = new ToolbarsCollection { Manager = this }; }
        public ToolbarsCollection Toolbars { get; }
        public ToolbarSettings ToolbarSettings { get; } = new ToolbarSettings();
        public DefaultableBoolean AlwaysShowMenusExpanded { get; set; }
        public RuntimeCustomizationOptions RuntimeCustomizationOptions { get; set; }
        public bool ShowQuickCustomizeButton { get; set; }
        public bool ShowShortcutsInToolTips { get; set; }
        public UltraToolbarsManager(IContainer container) : this() { container?.Add(this); }
        public RootToolsCollection Tools { get; }
        public Ribbon Ribbon { get; }
        public ContainerControl DockWithinContainer { get; set; }
        public Type DockWithinContainerBaseType { get; set; }
        public ImageList ImageListSmall { get; set; }
        public ImageList ImageListLarge { get; set; }
        /// <summary>
        /// Style, MenuAnimationStyle, the appearance, image sizes, LockToolbars, MdiMergeable and
        /// the theme flags are only stored here, whereas the library draws and behaves by them.
        /// </summary>
        public ToolbarStyle Style { get; set; }
        public MenuAnimationStyle MenuAnimationStyle { get; set; }
        public int ShowFullMenusDelay { get; set; }
        public int DesignerFlags { get; set; }
        public bool IsGlassSupported { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Size ImageSizeSmall { get; set; }
        public Size ImageSizeLarge { get; set; }
        public bool LockToolbars { get; set; }
        public bool MdiMergeable { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public DefaultableBoolean UseFlatMode { get; set; }
        public List<OptionSet> OptionSets { get; } = new List<OptionSet>();
        private bool visible = true;
        public bool Visible { get { return visible; } set { visible = value; RequestRefresh(); } }
        public event ToolClickEventHandler ToolClick;

        public void BeginInit() { }
        public void EndInit() { RequestRefresh(); }

        /// <summary>A right click on the control shows the pop-up menu tool of the key as its context menu.</summary>
        public void SetContextMenuUltra(Control control, string key)
        {
            if (contextMenuKeys.ContainsKey(control)) { contextMenuKeys[control] = key; return; }
            contextMenuKeys[control] = key;
            control.MouseUp += (s, e) =>
            {
                string menuKey;
                if (e.Button != MouseButtons.Right || !contextMenuKeys.TryGetValue(control, out menuKey) || menuKey == null || areas.Count == 0) return;
                var popup = Tools[menuKey] as PopupMenuTool;
                if (popup != null) areas[0].ShowPopup(popup, control, e.Location);
            };
        }
        private readonly Dictionary<Control, string> contextMenuKeys = new Dictionary<Control, string>();

        internal void Attach(UltraToolbarsDockArea area) { if (!areas.Contains(area)) areas.Add(area); RequestRefresh(); }

        internal void RequestRefresh() { if (updating > 0) return; foreach (var a in areas) a.RequestRefresh(); }

        internal void OnToolClick(ToolBase tool)
        {
            if (!EventManager.IsEnabled(ToolbarEventIds.ToolClick)) return;
            ActiveTool = Tools[tool.Key] ?? tool;
            // ListToolItem is always null here, even for a click on a list tool entry, which sets
            // the list's SelectedItem instead; the library passes the clicked entry.
            ToolClick?.Invoke(this, new ToolClickEventArgs(ActiveTool, null));
        }
    }

    /// <summary>The strip along one edge of the form. The top one shows the ribbon: an application menu button,
    /// one page per visible ribbon tab, and on it the visible groups with their tools.</summary>
    public class UltraToolbarsDockArea : Control
    {
        private UltraToolbarsManager manager;
        private DockedPosition position;
        private bool refreshPending;
        private TabControl tabs;
        private ToolStrip menuStrip;

        public UltraToolbarsDockArea() { Height = 0; }

        public UltraToolbarsManager ToolbarsManager
        {
            get { return manager; }
            set { manager = value; manager?.Attach(this); }
        }
        public DockedPosition DockedPosition
        {
            get { return position; }
            set
            {
                position = value;
                Dock = value == DockedPosition.Top ? DockStyle.Top : value == DockedPosition.Bottom ? DockStyle.Bottom
                     : value == DockedPosition.Left ? DockStyle.Left : value == DockedPosition.Right ? DockStyle.Right : DockStyle.None;
                RequestRefresh();
            }
        }
        public int InitialResizeAreaExtent { get; set; }

        private bool ShowsRibbon { get { return manager != null && position == DockedPosition.Top && manager.Visible && manager.Ribbon.Visible; } }

        private bool ShowsToolbars { get { return manager != null && position == DockedPosition.Top && manager.Visible && !manager.Ribbon.Visible && manager.Toolbars.Exists(t => t.Visible); } }

        internal void RequestRefresh()
        {
            if (refreshPending) return;
            if (!IsHandleCreated) { refreshPending = true; return; }
            refreshPending = true;
            BeginInvoke((MethodInvoker)Rebuild);
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            Rebuild();
        }

        private void Rebuild()
        {
            if (IsDisposed) return;	// posted before the form went: Windows Forms drops a disposed control's pending BeginInvoke
            refreshPending = false;
            if (ShowsToolbars)
            {
                BuildToolbars();
                return;
            }
            // Only a visible top area ever shows anything; areas at the other edges shrink to
            // zero, whereas the library docks toolbars on any edge.
            if (!ShowsRibbon)
            {
                Controls.Clear();
                if (Dock == DockStyle.Left || Dock == DockStyle.Right) Width = 0; else Height = 0;
                return;
            }
            int selected = tabs?.SelectedIndex ?? 0;
            SuspendLayout();
            Controls.Clear();
            tabs = new TabControl { Dock = DockStyle.Fill };
            foreach (var tab in manager.Ribbon.Tabs)
            {
                if (!tab.Visible) continue;
                var page = new TabPage(tab.Caption) { BackColor = BackColor };
                var flow = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true };
                foreach (var group in tab.Groups)
                {
                    if (!group.Visible) continue;
                    flow.Controls.Add(BuildGroup(group));
                }
                page.Controls.Add(flow);
                tabs.TabPages.Add(page);
            }
            if (selected >= 0 && selected < tabs.TabPages.Count) tabs.SelectedIndex = selected;
            menuStrip = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden };
            var app = new ToolStripDropDownButton(manager.Ribbon.ApplicationMenuButtonImage == null ? "\u2630" : "")
            {
                Image = manager.Ribbon.ApplicationMenuButtonImage,
                ShowDropDownArrow = false
            };
            var menu = manager.Ribbon.ApplicationMenu;
            AddMenuItems(app.DropDownItems, menu.ToolAreaLeft.Tools);
            if (HasVisible(menu.ToolAreaRight.Tools)) { app.DropDownItems.Add(new ToolStripSeparator()); AddMenuItems(app.DropDownItems, menu.ToolAreaRight.Tools); }
            if (HasVisible(menu.FooterToolbar.Tools)) { app.DropDownItems.Add(new ToolStripSeparator()); AddMenuItems(app.DropDownItems, menu.FooterToolbar.Tools); }
            menuStrip.Items.Add(app);
            Controls.Add(tabs);
            Controls.Add(menuStrip);
            Height = 150;
            ResumeLayout();
        }

        /// <summary>One tool strip a docked row, top row first; the toolbars of a row follow their docked columns.</summary>
        private void BuildToolbars()
        {
            SuspendLayout();
            DisposeStrips();
            var bars = manager.Toolbars.FindAll(t => t.Visible);
            bars.Sort((a, b) => a.DockedRow != b.DockedRow ? a.DockedRow.CompareTo(b.DockedRow) : a.DockedColumn.CompareTo(b.DockedColumn));
            var rows = new List<ToolStrip>();
            int row = int.MinValue;
            foreach (var bar in bars)
            {
                if (rows.Count == 0 || bar.DockedRow != row)
                {
                    rows.Add(new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, ImageList = manager.ImageListSmall });
                    row = bar.DockedRow;
                }
                var strip = rows[rows.Count - 1];
                if (strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                foreach (var t in bar.Tools)
                {
                    var shared = SharedOf(t);
                    if (!shared.Visible || t.InstanceProps.Visible == DefaultableBoolean.False) continue;
                    if (t.InstanceProps.IsFirstInGroup && strip.Items.Count > 0 && !(strip.Items[strip.Items.Count - 1] is ToolStripSeparator))
                        strip.Items.Add(new ToolStripSeparator());
                    var item = BuildItem(t, shared);
                    var tool = manager.Tools[t.Key] ?? t;
                    item.MouseUp += (s, e) => { if (e.Button == MouseButtons.Right) manager.OnBeforeToolbarListDropdown(tool); };	// a right click on a tool
                    strip.Items.Add(item);
                }
            }
            int height = 0;
            for (int i = rows.Count - 1; i >= 0; i--) { Controls.Add(rows[i]); height += rows[i].PreferredSize.Height; }
            Height = height;
            ResumeLayout();
        }

        /// <summary>The strips of the last build go, on this thread (left to the finalizer, Mono's disposal of a
        /// strip's hosted control lays out a strip that is gone and ends the process); the form's own controls a
        /// strip hosted stay.</summary>
        private void DisposeStrips()
        {
            var old = new List<Control>();
            foreach (Control c in Controls) old.Add(c);
            Controls.Clear();
            foreach (var c in old)
            {
                if (c is ToolStrip strip) KeepHostedControls(strip.Items);
                c.Dispose();
            }
        }

        /// <summary>A host goes with its strip (DisposeStrips), never by the finalizer.</summary>
        private static T NoFinalizer<T>(T host) where T : ToolStripControlHost { GC.SuppressFinalize(host); return host; }

        private static void KeepHostedControls(ToolStripItemCollection items)
        {
            for (int i = items.Count - 1; i >= 0; i--)
            {
                if (items[i] is ToolStripDropDownItem drop) KeepHostedControls(drop.DropDownItems);
                var host = items[i] as ToolStripControlHost;
                if (host == null || host is ToolStripComboBox) continue;
                var control = host.Control;
                items.RemoveAt(i);
                control.Parent?.Controls.Remove(control);
            }
        }

        private ToolStripItem BuildItem(ToolBase t, SharedProps shared)
        {
            var root = manager.Tools[t.Key] ?? t;
            var container = (t as ControlContainerTool)?.Control != null ? (ControlContainerTool)t : root as ControlContainerTool;
            if (container != null && container.Control != null)
            {
                var host = NoFinalizer(new ToolStripControlHost(container.Control) { ToolTipText = shared.ToolTipText, AutoSize = false });
                int width = t.InstanceProps.Width > 0 ? t.InstanceProps.Width : shared.Width > 0 ? shared.Width : container.Control.Width;
                host.Size = new Size(width, container.Control.Height);
                return host;
            }
            var image = ImageOf(shared, false) ?? shared.AppearancesSmall.AppearanceOnToolbar?.GetImage(manager.ImageListSmall);
            bool imageOnly = image != null && (shared.DisplayStyle == ToolDisplayStyle.Default || shared.DisplayStyle == ToolDisplayStyle.ImageOnlyOnToolbars);
            if (root is PopupMenuTool popup)
            {
                // a segmented pop-up is a button (its click is the tool's) beside its drop-down arrow
                ToolStripDropDownItem drop = popup.DropDownArrowStyle == DropDownArrowStyle.Segmented ? (ToolStripDropDownItem)new ToolStripSplitButton(shared.Caption, image) : new ToolStripDropDownButton(shared.Caption, image);
                drop.Enabled = shared.Enabled; drop.ToolTipText = shared.ToolTipText ?? shared.Caption;
                drop.DisplayStyle = imageOnly ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.ImageAndText;
                if (drop is ToolStripSplitButton split) split.ButtonClick += (s, e) => manager.OnToolClick(root);
                // Mono shows an item's tool tip 500 ms after the pointer came onto it, also once its drop-down is open:
                // the tip then lies on the drop-down's first entry and takes the click meant for it; no tip while open
                string tip = drop.ToolTipText;
                drop.DropDownOpening += (s, e) => { drop.AutoToolTip = false; drop.ToolTipText = ""; };
                drop.DropDownClosed += (s, e) => { drop.AutoToolTip = true; drop.ToolTipText = tip; };
                AddMenuItems(drop.DropDownItems, popup.Tools);
                return drop;
            }
            if (root is PopupControlContainerTool holder)
            {
                var drop = new ToolStripSplitButton(shared.Caption, image) { Enabled = shared.Enabled, ToolTipText = shared.ToolTipText ?? shared.Caption,
                    DisplayStyle = imageOnly ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.ImageAndText };
                if (holder.Control != null) drop.DropDownItems.Add(NoFinalizer(new ToolStripControlHost(holder.Control) { AutoSize = false, Size = holder.Control.Size }));
                holder.DropDown = drop;
                drop.ButtonClick += (s, e) => drop.ShowDropDown();	// the whole tool opens its control, as a non-segmented drop-down
                return drop;
            }
            if (root is ComboBoxTool combo)
            {
                var box = NoFinalizer(new ToolStripComboBox { ToolTipText = shared.ToolTipText ?? shared.Caption, Enabled = shared.Enabled, DropDownStyle = ComboBoxStyle.DropDownList });
                if (combo.ValueList != null) foreach (var item in combo.ValueList.ValueListItems) box.Items.Add(item);
                box.SelectedIndexChanged += (s, e) => { if (combo.ValueList != null) combo.ValueList.SelectedIndex = box.SelectedIndex; manager.OnToolValueChanged(root); };
                return box;
            }
            if (root is LabelTool)
            {
                return new ToolStripLabel(shared.Caption, image) { DisplayStyle = imageOnly ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.ImageAndText, ToolTipText = shared.ToolTipText };
            }
            var button = new ToolStripButton(shared.Caption, image)
            {
                DisplayStyle = imageOnly ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.ImageAndText,
                ToolTipText = shared.ToolTipText ?? shared.Caption,
                Enabled = shared.Enabled,
                Checked = root.Checked
            };
            button.Click += (s, e) => { if (root is StateButtonTool) root.Checked = !root.Checked; manager.OnToolClick(root); };
            return button;
        }

        private bool HasVisible(ToolsCollection tools) { return tools.Exists(t => SharedOf(t).Visible); }

        /// <summary>The tools of a pop-up menu as a context menu shown at a point of a control.</summary>
        internal void ShowPopup(PopupMenuTool popup, Control control, Point location)
        {
            var menu = new ContextMenuStrip();
            AddMenuItems(menu.Items, RootOf(popup).Tools);
            if (menu.Items.Count > 0) menu.Show(control, location);
        }

        private SharedProps SharedOf(ToolBase t) { return (manager.Tools[t.Key] ?? t).SharedPropsInternal; }

        /// <summary>A pop-up placed on a ribbon group or menu shows the tools of the manager's tool of its key.</summary>
        private PopupMenuTool RootOf(PopupMenuTool popup) { return manager.Tools[popup.Key] as PopupMenuTool ?? popup; }

        private void AddMenuItems(ToolStripItemCollection items, ToolsCollection tools)
        {
            foreach (var t in tools)
            {
                var shared = SharedOf(t);
                if (!shared.Visible || t.InstanceProps.Visible == DefaultableBoolean.False) continue;
                var root = manager.Tools[t.Key] ?? t;
                if (root is ListTool list)
                {
                    foreach (var entry in list.ListToolItems)
                    {
                        var listEntry = entry;
                        var entryItem = new ToolStripMenuItem(entry.Text ?? entry.Key) { Enabled = shared.Enabled };
                        entryItem.Click += (s, e) => { list.SelectedItem = listEntry; manager.OnToolClick(root); };
                        items.Add(entryItem);
                    }
                    continue;
                }
                var item = new ToolStripMenuItem(shared.Caption, ImageOf(shared, false)) { Enabled = shared.Enabled, Checked = root.Checked };
                if (shared.Shortcut != Shortcut.None) item.ShortcutKeys = (Keys)shared.Shortcut;
                if (root is PopupMenuTool popup) AddMenuItems(item.DropDownItems, popup.Tools);
                // a pop-up holding no tools clicks as a button
                if (item.DropDownItems.Count == 0) { var tool = root; item.Click += (s, e) => { if (tool is StateButtonTool) tool.Checked = !tool.Checked; manager.OnToolClick(tool); }; }
                items.Add(item);
            }
        }

        private Image ImageOf(SharedProps shared, bool large)
        {
            var a = large ? shared.AppearancesLarge.Appearance : shared.AppearancesSmall.Appearance;
            var img = a.GetImage(large ? manager.ImageListLarge ?? manager.ImageListSmall : manager.ImageListSmall);
            if (img == null && large) img = shared.AppearancesSmall.Appearance.GetImage(manager.ImageListSmall);
            return img;
        }

        /// <summary>
        /// Every tool of a group becomes a large flat button whatever its kind. A state button does
        /// not toggle, a combo box or control container shows no control, and InstanceProps.Visible
        /// is not checked. The library shows each tool by its kind and size.
        /// </summary>
        private Control BuildGroup(RibbonGroup group)
        {
            var box = new GroupBox { Text = group.Caption, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, MaximumSize = new Size(0, 94) };
            var strip = new FlowLayoutPanel { Location = box.DisplayRectangle.Location, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false, FlowDirection = FlowDirection.LeftToRight };
            foreach (var t in group.Tools)
            {
                var shared = SharedOf(t);
                if (!shared.Visible) continue;
                var b = new Button
                {
                    Text = shared.Caption,
                    Image = ImageOf(shared, true),
                    TextImageRelation = TextImageRelation.ImageAboveText,
                    Enabled = shared.Enabled,
                    AutoSize = true,
                    MinimumSize = new Size(64, 64),
                    FlatStyle = FlatStyle.Flat
                };
                b.FlatAppearance.BorderSize = 0;
                var tool = t;
                if (t is PopupMenuTool popup)
                {
                    var cm = new ContextMenuStrip();
                    AddMenuItems(cm.Items, RootOf(popup).Tools);
                    b.Click += (s, e) => cm.Show(b, new Point(0, b.Height));
                }
                else b.Click += (s, e) => manager.OnToolClick(tool);
                strip.Controls.Add(b);
            }
            box.Controls.Add(strip);
            return box;
        }
    }
}
