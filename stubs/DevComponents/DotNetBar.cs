// Stand-in for DevComponents.DotNetBar: items, side bar, styles, tab control; only the members the callers use.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public enum eBorderType { None, SingleLine, Etched, Raised, Sunken, DoubleLine }
    public enum eButtonStyle { Default, TextOnlyAlways, ImageAndText }
    public enum eCircularProgressType { Line, Dot, Donut, Spoke, Pie }
    public enum eCornerType { Inherit, Square, Rounded, Diagonal }
    public enum eDotNetBarStyle { OfficeXP, Office2000, Office2003, VS2005, Office2007, StyleManagerControlled, Windows7, Office2010, Metro, OfficeMobile2014 }
    public enum eImagePosition { Left, Right, Top, Bottom }
    public enum eItemAlignment { Near, Center, Far }
    public enum eStyle { Office2007Blue, Office2007Silver, Office2007Black, Office2007VistaGlass, Office2010Silver, Metro, OfficeMobile2014 }
    public enum eStyleBorderType { None, Solid, Dash, Dot, DashDot, DashDotDot, Double, Etched, Raised, Sunken }
    public enum eSymbolSet { Awesome, Material }

    /// <summary>The look of an element.</summary>
    public class ElementStyle
    {
        public string Name { get; set; }
        public string Class { get; set; }
        public string Description { get; set; }
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public int BackColorGradientAngle { get; set; }
        public Color BorderColor { get; set; }
        public eStyleBorderType Border { get; set; }
        public eStyleBorderType BorderBottom { get; set; }
        public eStyleBorderType BorderLeft { get; set; }
        public eStyleBorderType BorderRight { get; set; }
        public eStyleBorderType BorderTop { get; set; }
        public int BorderWidth { get; set; }
        public int BorderBottomWidth { get; set; }
        public int BorderLeftWidth { get; set; }
        public int BorderRightWidth { get; set; }
        public int BorderTopWidth { get; set; }
        public int CornerDiameter { get; set; }
        public eCornerType CornerType { get; set; }
        public int PaddingBottom { get; set; }
        public int PaddingLeft { get; set; }
        public int PaddingRight { get; set; }
        public int PaddingTop { get; set; }
        public Color TextColor { get; set; }
        public Font Font { get; set; }
        public Color BorderBottomColor { get; set; }
        public Color BorderLeftColor { get; set; }
        public Color BorderRightColor { get; set; }
        public Color BorderTopColor { get; set; }
        public Color BackColor2SchemePart { get; set; }
    }

    /// <summary>An item of a bar; it has sub items and raises Click.</summary>
    public class BaseItem : Component
    {
        private string text = "";
        private bool visible = true;
        internal Control View;
        public BaseItem() { SubItems = new SubItemsCollection(this); }
        public BaseItem(string name) : this() { Name = name; }
        public BaseItem(string name, string text) : this(name) { this.text = text ?? ""; }
        public string Name { get; set; }
        public virtual string Text { get { return text; } set { text = value ?? ""; Changed(); } }
        public bool Visible { get { return visible; } set { visible = value; Changed(); } }
        public bool Enabled { get; set; } = true;
        public object Tag { get; set; }
        public string Tooltip { get; set; }
        public bool FontBold { get; set; }
        public eItemAlignment ItemAlignment { get; set; }
        public SubItemsCollection SubItems { get; }
        public BaseItem Parent { get; internal set; }
        public event EventHandler Click;
        public virtual void RaiseClick() { Click?.Invoke(this, EventArgs.Empty); }
        /// <summary>
        /// Changed only invalidates a View that has been set, and the owners inside SideBar and
        /// SuperTabControl are bare items with no view. So text or visibility set on an item after
        /// the handle exists shows only when the side bar next rebuilds. DotNetBar updates the
        /// shown item at once.
        /// </summary>
        internal protected virtual void Changed() { if (View != null) View.Invalidate(); Parent?.Changed(); }
    }

    public class SubItemsCollection : List<BaseItem>
    {
        private readonly BaseItem owner;
        internal SubItemsCollection(BaseItem owner) { this.owner = owner; }
        public BaseItem this[string name] { get { return Find(i => i.Name == name); } }
        public new void Add(BaseItem item) { item.Parent = owner; base.Add(item); owner.Changed(); }
        public new void AddRange(IEnumerable<BaseItem> items) { foreach (var i in items) Add(i); }
        public bool Contains(string name) { return this[name] != null; }
    }

    public class ButtonItem : BaseItem
    {
        public ButtonItem() { }
        public ButtonItem(string name) : base(name) { }
        public ButtonItem(string name, string text) : base(name, text) { }
        public eButtonStyle ButtonStyle { get; set; }
        public eImagePosition ImagePosition { get; set; }
        public Image Image { get; set; }
        public int ImageIndex { get; set; } = -1;
        public bool Checked { get; set; }
        public string Symbol { get; set; }
        public eSymbolSet SymbolSet { get; set; }
        public Color SymbolColor { get; set; }
        public float SymbolSize { get; set; }
    }

    /// <summary>A panel of a side bar: a header with its items below.</summary>
    public class SideBarPanelItem : BaseItem
    {
        public SideBarPanelItem() { }
        public SideBarPanelItem(string name, string text) : base(name, text) { }
        /// <summary>
        /// Expanded is only stored here. The side bar shows the items of the panel set as
        /// ExpandedPanel, while in DotNetBar setting Expanded expands the panel itself.
        /// </summary>
        public bool Expanded { get; set; }
    }

    /// <summary>A side bar: each panel shows its header as a button; the expanded panel shows its items as buttons below.</summary>
    public class SideBar : Panel
    {
        private SideBarPanelItem expanded;
        public SideBar() { Panels = new SubItemsCollection(new BaseItem()); AutoScroll = true; }
        public SubItemsCollection Panels { get; }
        public ImageList Images { get; set; }
        public eDotNetBarStyle Style { get; set; }
        /// <summary>
        /// This hides Panel.BorderStyle, so a value set here draws no border. In DotNetBar it sets
        /// the side bar's border.
        /// </summary>
        public new eBorderType BorderStyle { get; set; }
        public SideBarPanelItem ExpandedPanel
        {
            get { return expanded; }
            set { expanded = value; RebuildView(); }
        }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); RebuildView(); }

        private void RebuildView()
        {
            if (!IsHandleCreated) return;
            SuspendLayout();
            Controls.Clear();
            var ordered = new List<Control>();
            foreach (var p in Panels)
            {
                if (!p.Visible) continue;
                var panel = p as SideBarPanelItem;
                var head = new Button { Text = p.Text, Dock = DockStyle.Top, Height = 26, Font = new Font(Font, p.FontBold ? FontStyle.Bold : FontStyle.Regular) };
                head.Click += (s, e) => { ExpandedPanel = panel; p.RaiseClick(); };
                ordered.Add(head);
                if (panel != null && panel == expanded)
                {
                    foreach (var item in panel.SubItems)
                    {
                        if (!item.Visible) continue;
                        var it = item;
                        var b = new Button { Text = it.Text, Dock = DockStyle.Top, Height = 60, FlatStyle = FlatStyle.Flat, Image = (it as ButtonItem)?.Image, TextImageRelation = TextImageRelation.ImageAboveText };
                        b.Click += (s, e) => it.RaiseClick();
                        ordered.Add(b);
                    }
                }
            }
            for (int i = ordered.Count - 1; i >= 0; i--) Controls.Add(ordered[i]);
            ResumeLayout();
        }
    }

    /// <summary>Application-wide colour style; the stand-in keeps the plain look.</summary>
    public class StyleManager : Component
    {
        public StyleManager() { }
        public StyleManager(IContainer container) { container?.Add(this); }
        public eStyle ManagerStyle { get; set; }
        public Metro.ColorTables.MetroColorGeneratorParameters MetroColorParameters { get; set; }
        /// <summary>
        /// This is empty, so the application style and colour stay as they are. DotNetBar restyles
        /// its controls.
        /// </summary>
        public static void ChangeStyle(eStyle style, Color color) { }
    }

    public class SuperTabItem : BaseItem
    {
        public Control AttachedControl { get; set; }
        public eItemAlignment TextAlignment { get; set; }
        public Font TabFont { get; set; }
        public Font SelectedTabFont { get; set; }
        public bool GlobalItem { get; set; }
    }

    public class SuperTabControlBox : BaseItem
    {
        public BaseItem CloseBox { get; } = new BaseItem();
        public BaseItem MenuBox { get; } = new BaseItem();
    }

    /// <summary>The page of a SuperTabControl; its tab shows the text of its SuperTabItem.</summary>
    public class SuperTabControlPanel : TabPage
    {
        public SuperTabItem TabItem { get; set; }
        public override string Text { get { return TabItem != null ? TabItem.Text : base.Text; } set { base.Text = value; } }
    }

    /// <summary>A tab control whose tabs are SuperTabItems showing their attached panels.</summary>
    public class SuperTabControl : TabControl, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public SuperTabControl() { Tabs = new SubItemsCollection(new BaseItem()); }
        /// <summary>
        /// Items added to Tabs create no TabPage here, so only pages added to TabPages appear as
        /// tabs. In DotNetBar each SuperTabItem in Tabs shows as a tab.
        /// </summary>
        public SubItemsCollection Tabs { get; }
        public SuperTabControlBox ControlBox { get; } = new SuperTabControlBox();
        public Font TabFont { get; set; }
        public Font SelectedTabFont { get; set; }
        public bool ReorderTabsEnabled { get; set; }
        /// <summary>-1 (no tab) is not passed on: Mono's TabControl would leave the first page showing under every other.</summary>
        public int SelectedTabIndex { get { return SelectedIndex; } set { if (value >= 0 && value < TabCount) SelectedIndex = value; } }
    }
}

namespace DevComponents.DotNetBar.Metro.ColorTables
{
    public class MetroColorGeneratorParameters
    {
        public MetroColorGeneratorParameters(Color canvasColor, Color baseColor) { CanvasColor = canvasColor; BaseColor = baseColor; }
        public Color CanvasColor { get; }
        public Color BaseColor { get; }
    }
}
