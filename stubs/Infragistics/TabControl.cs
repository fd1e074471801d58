// Stand-in for Infragistics.Win.UltraWinTabControl: a Windows Forms tab control whose tabs are keyed and can be hidden.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabCloseButtonLocation { None, HeaderArea, Tab }
    public enum TabCloseButtonAlignment { Left, Right }
    public enum TabLayoutStyle { SingleRowAutoSize, SingleRowFixed, SingleRowSizeToFit, MultiRowAutoSize, ScrollingWithAllTabsWithinBounds }
    public enum ScrollArrowStyle { Default, Standard, VisualStudio, Button }
    [System.Flags] public enum ScrollButtonTypes { None = 0, NextItem = 1, PreviousItem = 2, NextPage = 4, PreviousPage = 8, ScrollLeftButton = PreviousItem, ScrollRightButton = NextItem, First = 16, Last = 32, NextPagePreviousPage = NextPage | PreviousPage, FirstLast = First | Last, Thumb = 64 }
}

namespace Infragistics.Win.UltraWinTabControl
{
    public enum ViewStyle { Default, Standard, Office2003, Office2007, VisualStudio2005, VisualStudio2008, VisualStudio2012, VisualStudio }
    public enum UltraTabControlStyle { Default, Flat, PropertyPage, VisualStudio2005, Wizard, Office2007Ribbon, VisualStudio, JustIcons, VisioOffice2003 }

    public class Margins
    {
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public int Bottom { get; set; }
    }

    /// <summary>The page of one tab.</summary>
    public class UltraTabPageControl : TabPage
    {
        public UltraTab Tab { get; internal set; }
    }

    /// <summary>The page whose controls all tabs share; it shows no tab of its own.</summary>
    public class UltraTabSharedControlsPage : UltraTabPageControl { }

    /// <summary>One tab: key, text, page, visibility.</summary>
    public class UltraTab
    {
        private string text = "";
        private bool visible = true;
        internal UltraTabControl Owner;
        public UltraTab() { }
        public UltraTab(string key, string text) { Key = key; this.text = text ?? ""; }
        public string Key { get; set; }
        public object Tag { get; set; }
        public string ForceApplyResources { get; set; }
        public int Index { get { return Owner == null ? -1 : Owner.Tabs.IndexOf(this); } }
        public UltraTabPageControl TabPage { get; set; }
        public string Text { get { return text; } set { text = value ?? ""; if (TabPage != null) TabPage.Text = text; } }
        public bool Visible { get { return visible; } set { visible = value; Owner?.SyncPages(); } }
        /// <summary>
        /// Only stored: a tab set to false can still be selected and clicked here, while
        /// Infragistics does not let the user select a disabled tab.
        /// </summary>
        public bool Enabled { get; set; } = true;
        public bool Selected
        {
            get { return Owner != null && TabPage != null && Owner.SelectedTab == this; }
            set { if (value && Owner != null && visible && TabPage != null) Owner.SelectedTab = this; }
        }
        public bool Active { get { return Selected; } set { Selected = value; } }
    }

    public class UltraTabsCollection : List<UltraTab>
    {
        private readonly UltraTabControl owner;
        internal UltraTabsCollection(UltraTabControl owner) { this.owner = owner; }
        public UltraTab this[string key] { get { return Find(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase)); } }
        public new void Add(UltraTab tab) { tab.Owner = owner; base.Add(tab); owner.SyncPages(); }
        public UltraTab Add(string key, string text) { var t = new UltraTab(key, text); Add(t); return t; }
        public new void AddRange(IEnumerable<UltraTab> tabs) { foreach (var t in tabs) { t.Owner = owner; base.Add(t); } owner.SyncPages(); }
        public bool Exists(string key) { return this[key] != null; }
    }

    public class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab tab) { Tab = tab; }
        public UltraTab Tab { get; }
    }
    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    public class SelectedTabChangingEventArgs : System.ComponentModel.CancelEventArgs
    {
        public SelectedTabChangingEventArgs(UltraTab tab) { Tab = tab; }
        public UltraTab Tab { get; }
    }
    public delegate void SelectedTabChangingEventHandler(object sender, SelectedTabChangingEventArgs e);

    public class ActiveTabChangedEventArgs : EventArgs
    {
        public ActiveTabChangedEventArgs(UltraTab tab) { Tab = tab; }
        public UltraTab Tab { get; }
    }
    public delegate void ActiveTabChangedEventHandler(object sender, ActiveTabChangedEventArgs e);

    /// <summary>A tab control: the shown pages are those of the visible tabs, in the order of Tabs.</summary>
    public class UltraTabControl : TabControl, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        private readonly UltraTabsCollection tabs;
        private bool syncing;
        public UltraTabControl() { tabs = new UltraTabsCollection(this); }
        public Appearance ActiveTabAppearance { get; set; } = new Appearance();
        public UltraTabsCollection Tabs { get { return tabs; } }
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        public UltraTabSharedControlsPage SharedControls { get { return SharedControlsPage; } }
        public ViewStyle ViewStyle { get; set; }
        public UltraTabControlStyle Style { get; set; }
        public UltraWinTabs.TabLayoutStyle TabLayoutStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance ClientAreaAppearance { get; set; } = new Appearance();
        /// <summary>Kept as given; the stand-in's tabs show no close button.</summary>
        public Appearance CloseButtonAppearance { get; set; } = new Appearance();
        public bool UseAppStyling { get; set; }
        /// <summary>
        /// Only stored: the margins are never applied to the pages, so each page fills the standard
        /// client area whatever values are set.
        /// </summary>
        public Margins TabPageMargins { get; } = new Margins();
        public bool ShowButtonSeparators { get; set; }
        public UltraWinTabs.ScrollArrowStyle ScrollArrowStyle { get; set; }
        public UltraWinTabs.ScrollButtonTypes ScrollButtonTypes { get; set; }
        /// <summary>Kept as given; the standard tab strip is drawn.</summary>
        public UIElementButtonStyle ScrollButtonStyle { get; set; }
        public DefaultableBoolean ShowPartialTabs { get; set; }
        public DefaultableBoolean ShowTabListButton { get; set; }
        public DefaultableBoolean UseFlatMode { get; set; }
        public event SelectedTabChangedEventHandler SelectedTabChanged;
        public event SelectedTabChangingEventHandler SelectedTabChanging;
        public event ActiveTabChangedEventHandler ActiveTabChanged;

        public new UltraTab SelectedTab
        {
            get { var p = base.SelectedTab as UltraTabPageControl; return p?.Tab; }
            set { if (value?.TabPage != null && TabPages.Contains(value.TabPage)) base.SelectedTab = value.TabPage; }
        }
        public UltraTab ActiveTab { get { return SelectedTab; } set { SelectedTab = value; } }

        protected override Control.ControlCollection CreateControlsInstance() { return new PageCollection(this); }

        private class PageCollection : TabControl.ControlCollection
        {
            private readonly UltraTabControl owner;
            public PageCollection(UltraTabControl owner) : base(owner) { this.owner = owner; }
            public override void Add(Control value)
            {
                // A shared controls page is only remembered here and never added as a control, so
                // its controls appear on no tab, whereas Infragistics shows the shared controls on
                // every tab page.
                if (value is UltraTabSharedControlsPage shared) { owner.SharedControlsPage = shared; return; }
                if (owner.syncing || !(value is UltraTabPageControl page) || owner.tabs.Count == 0 || owner.IsShown(page)) base.Add(value);
            }
        }

        private bool IsShown(UltraTabPageControl page)
        {
            var tab = tabs.Find(t => t.TabPage == page);
            return tab == null || tab.Visible;
        }

        /// <summary>Shows the pages of the visible tabs in tab order, each with its tab's text.</summary>
        internal void SyncPages()
        {
            var selected = base.SelectedTab;
            syncing = true;
            SuspendLayout();
            try
            {
                var want = new List<TabPage>();
                foreach (var t in tabs)
                {
                    if (t.TabPage == null) continue;
                    t.TabPage.Tab = t;
                    t.TabPage.Text = t.Text;
                    if (t.Visible) want.Add(t.TabPage);
                }
                bool same = want.Count == TabPages.Count;
                for (int i = 0; same && i < want.Count; i++) same = TabPages[i] == want[i];
                if (!same)
                {
                    TabPages.Clear();
                    foreach (var p in want) TabPages.Add(p);
                    if (selected != null && TabPages.Contains(selected)) base.SelectedTab = selected;
                }
            }
            finally { syncing = false; ResumeLayout(); }
        }

        /// <summary>SelectedTabChanging may cancel the change to the tab of the page being selected.</summary>
        protected override void OnSelecting(TabControlCancelEventArgs e)
        {
            base.OnSelecting(e);
            if (syncing || e.Cancel || SelectedTabChanging == null) return;
            var args = new SelectedTabChangingEventArgs((e.TabPage as UltraTabPageControl)?.Tab);
            SelectedTabChanging(this, args);
            e.Cancel = args.Cancel;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (!syncing) SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(SelectedTab));
            if (!syncing) ActiveTabChanged?.Invoke(this, new ActiveTabChangedEventArgs(SelectedTab));
        }
    }
}
