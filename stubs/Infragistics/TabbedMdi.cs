// Stand-in for Infragistics.Win.UltraWinTabbedMdi (tabbed MDI children) and UltraWinToolTip.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinTabbedMdi
{
    /// <summary>
    /// Unlike the library, which draws its own tab areas, this stub docks a Windows Forms
    /// TabControl at the top of the MDI parent; a child gets its tab when first activated, is
    /// maximized then, and loses the tab when it closes.
    /// </summary>
    public enum ViewStyle { Default, Standard, Office2003, Office2007, VisualStudio2005, VisualStudio2008 }

    public partial class TabGroupSettings { public TabCloseButtonLocation CloseButtonLocation { get; set; } }
    public partial class TabSettings { public TabCloseButtonAlignment CloseButtonAlignment { get; set; } }
    public partial class MdiTabSettings : TabSettings { }

    /// <summary>Shows each MDI child of the parent as a tab above the client area; picking a tab activates its child,
    /// which fills the client area.</summary>
    public partial class UltraTabbedMdiManager : Component, ISupportInitialize
    {
        private Form parent;
        private TabControl strip;
        private readonly Dictionary<Form, TabPage> pages = new Dictionary<Form, TabPage>();
        private bool switching;

        public UltraTabbedMdiManager() { }
        public UltraTabbedMdiManager(IContainer container) { container?.Add(this); }
        public bool ShowToolTips { get; set; }
        /// <summary>
        /// ViewStyle, ShowToolTips and the tab and tab group settings are only stored here and
        /// nothing reads them, whereas the library draws its tabs by them.
        /// </summary>
        public ViewStyle ViewStyle { get; set; }
        public TabGroupSettings TabGroupSettings { get; } = new TabGroupSettings();
        public TabSettings TabSettings { get; } = new TabSettings();
        private bool enabled = true;
        /// <summary>Off: no tabs, the children are plain MDI windows; on: the active child gets its tab.</summary>
        public bool Enabled
        {
            get { return enabled; }
            set
            {
                enabled = value;
                if (strip == null) return;
                if (value) { OnChildActivate(this, EventArgs.Empty); return; }
                pages.Clear();
                strip.TabPages.Clear();
                strip.Visible = false;
            }
        }
        public void BeginInit() { }
        public void EndInit() { }

        public Form MdiParent
        {
            get { return parent; }
            set
            {
                if (parent != null) parent.MdiChildActivate -= OnChildActivate;
                parent = value;
                if (parent == null) return;
                parent.MdiChildActivate += OnChildActivate;
                strip = new TabControl { Dock = DockStyle.Top, Height = 24, Visible = false };
                strip.SelectedIndexChanged += (s, e) =>
                {
                    if (switching || strip.SelectedTab == null) return;
                    foreach (var kv in pages) if (kv.Value == strip.SelectedTab) kv.Key.Activate();
                };
                parent.Controls.Add(strip);
            }
        }

        private void OnChildActivate(object sender, EventArgs e)
        {
            var child = parent.ActiveMdiChild;
            if (!enabled || child == null || strip == null) return;
            if (!pages.TryGetValue(child, out var page))
            {
                page = new TabPage(child.Text);
                pages[child] = page;
                child.TextChanged += (s, a) => page.Text = child.Text;
                child.FormClosed += (s, a) => { pages.Remove(child); strip.TabPages.Remove(page); strip.Visible = strip.TabPages.Count > 0; };
                strip.TabPages.Add(page);
                child.WindowState = FormWindowState.Maximized;
            }
            switching = true;
            strip.SelectedTab = page;
            strip.Visible = true;
            switching = false;
        }
    }
}

namespace Infragistics.Win.UltraWinToolTip
{
    /// <summary>Tool tips for the controls of one container, shown with a Windows Forms tool tip.</summary>
    public partial class UltraToolTipManager : Component
    {
        private readonly ToolTip tip = new ToolTip();
        public UltraToolTipManager() { }
        public UltraToolTipManager(IContainer container) { container?.Add(this); }
        public Control ContainingControl { get; set; }
        public ToolTipDisplayStyle DisplayStyle { get; set; }
        public ToolTipImage ToolTipImage { get; set; }
        public void SetToolTip(Control control, string text) { tip.SetToolTip(control, text); }
        public Appearance Appearance { get; set; } = new Appearance();
        private readonly Dictionary<Control, UltraToolTipInfo> infos = new Dictionary<Control, UltraToolTipInfo>();
        /// <summary>The tool tip settings of a control, made on first use; its text shows on hover.</summary>
        public UltraToolTipInfo GetUltraToolTip(Control control)
        {
            UltraToolTipInfo info;
            if (!infos.TryGetValue(control, out info))
            {
                info = new UltraToolTipInfo(tip, control);
                infos.Add(control, info);
            }
            return info;
        }
    }

    /// <summary>The tool tip of one control: title and text go to the Windows Forms tool tip.</summary>
    public class UltraToolTipInfo
    {
        private readonly ToolTip tip;
        private readonly Control control;
        private string text = string.Empty;
        internal UltraToolTipInfo(ToolTip tip, Control control) { this.tip = tip; this.control = control; }
        /// <summary>
        /// All controls share one Windows Forms tool tip, so a title set for one control shows on
        /// every control's tip; the library keeps a title per control.
        /// </summary>
        public string ToolTipTitle { get { return tip.ToolTipTitle; } set { tip.ToolTipTitle = value ?? string.Empty; } }
        public string ToolTipText { get { return text; } set { text = value ?? string.Empty; tip.SetToolTip(control, text); } }
        public string ToolTipTextFormatted { get { return text; } set { ToolTipText = value; } }
        public ToolTipImage ToolTipImage { get; set; }
        public Appearance Appearance { get; } = new Appearance();
        public DefaultableBoolean Enabled { get; set; }
    }
}
