// Stand-in for Infragistics (not the vendor's library): the members the main program's window (008 MDIParent)
// uses beyond the rest of the stand-in: batched updates and event switches of the toolbars manager, where a tool
// sits, list, combo and pop-up container tools, value lists, docked toolbar places, status panel sizing, and the
// dock, tabbed MDI and tool tip settings it sets.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath, EllipsisCharacterWithLineLimit }

    public partial class Appearance
    {
        public TextTrimming TextTrimming { get; set; }
        public System.Windows.Forms.Cursor Cursor { get; set; }
    }


}

namespace Infragistics.Win.UltraWinToolbars
{
    public enum ToolbarEventIds { ToolClick, ToolValueChanged, AfterToolCloseup, BeforeToolDropdown, BeforeToolbarListDropdown }
    public enum StateButtonMenuDisplayStyle { Default, DisplayCheckmark, DisplayToolImage }
    public enum DropDownArrowStyle { Default, None, Standard, Segmented }

    /// <summary>Switches events of the manager off and on; a switched-off event is not raised.</summary>
    public class EventManager
    {
        private readonly HashSet<ToolbarEventIds> off = new HashSet<ToolbarEventIds>();
        public void SetEnabled(ToolbarEventIds id, bool enabled) { if (enabled) off.Remove(id); else off.Add(id); }
        public bool IsEnabled(ToolbarEventIds id) { return !off.Contains(id); }
    }

    public class ToolEventArgs : EventArgs
    {
        public ToolEventArgs(ToolBase tool) { Tool = tool; }
        public ToolBase Tool { get; }
    }
    public delegate void ToolEventHandler(object sender, ToolEventArgs e);

    public class ToolDropdownEventArgs : ToolEventArgs
    {
        public ToolDropdownEventArgs(ToolBase tool) : base(tool) { }
    }
    public delegate void ToolDropdownEventHandler(object sender, ToolDropdownEventArgs e);

    public class BeforeToolbarListDropdownEventArgs : CancelEventArgs { }
    public delegate void BeforeToolbarListDropdownEventHandler(object sender, BeforeToolbarListDropdownEventArgs e);

    /// <summary>A toolbar or a menu of tools.</summary>
    public abstract class UltraToolbarBase
    {
        public abstract ToolsCollection Tools { get; }
    }

    public class ToolsCollectionBase : List<ToolBase> { }

    /// <summary>Walks the tools of a collection.</summary>
    public class ToolEnumerator : IDisposable
    {
        private readonly List<ToolBase> tools;
        private int index = -1;
        internal ToolEnumerator(List<ToolBase> tools) { this.tools = new List<ToolBase>(tools); }
        public ToolBase Current { get { return tools[index]; } }
        public bool MoveNext() { return ++index < tools.Count; }
        public void Dispose() { }
    }

    /// <summary>The manager's own tools, the ones the placings share.</summary>
    public class RootToolsCollection : ToolsCollection
    {
        public RootToolsCollection(Func<UltraToolbarsManager> manager) : base(manager) { }
    }

    public partial class ToolsCollection
    {
        public new ToolEnumerator GetEnumerator() { return new ToolEnumerator(this); }
        public ToolBase InsertTool(int index, string key)
        {
            var root = manager()?.Tools[key];
            if (root == null) return null;
            Insert(Math.Min(Math.Max(index, 0), Count), root);
            manager()?.RequestRefresh();
            return root;
        }
    }

    public partial class ToolBase
    {
        /// <summary>The menu that holds the tool, or else the toolbar.</summary>
        public object Owner { get { return (object)OwningMenu ?? OwningToolbar; } }
        public PopupMenuTool OwningMenu
        {
            get
            {
                if (Manager == null) return null;
                foreach (var t in Manager.Tools)
                    if (t is PopupMenuTool menu && menu != this && menu.Tools.Contains(this)) return menu;
                return null;
            }
        }
        public UltraToolbar OwningToolbar { get { return Manager?.Toolbars.Find(b => b.Tools.Contains(this)); } }
        public bool OwnerIsMenu { get { return OwningMenu != null; } }
        public bool OwnerIsToolbar { get { return OwningToolbar != null; } }
    }

    public partial class StateButtonTool
    {
        public StateButtonMenuDisplayStyle MenuDisplayStyle { get; set; }
    }

    public partial class PopupMenuTool
    {
        public DropDownArrowStyle DropDownArrowStyle { get; set; }
        /// <summary>Shows the menu's tools as a context menu at the mouse.</summary>
        public void ShowPopup()
        {
            var menu = new ContextMenuStrip();
            foreach (var t in Tools)
            {
                var root = Manager?.Tools[t.Key] ?? t;
                var item = new ToolStripMenuItem(root.SharedProps.Caption) { Enabled = root.SharedProps.Enabled, Checked = root.Checked };
                item.Click += (s, e) => { if (root is StateButtonTool) root.Checked = !root.Checked; Manager?.OnToolClick(root); };
                menu.Items.Add(item);
            }
            menu.Show(Cursor.Position);
        }
    }

    /// <summary>One entry of a list tool.</summary>
    public class ListToolItem
    {
        public ListToolItem(string key, string text) { Key = key; Text = text; }
        public string Key { get; set; }
        public string Text { get; set; }
    }

    public class ListToolItemsCollection : List<ListToolItem>
    {
        public ListToolItem Add(string key, string text) { var item = new ListToolItem(key, text); Add(item); return item; }
        public bool Exists(string key) { return IndexOf(key) >= 0; }
        public int IndexOf(string key) { return FindIndex(i => i.Key == key); }
        public ListToolItem Insert(int index, string key, string text) { var item = new ListToolItem(key, text); Insert(index, item); return item; }
    }

    /// <summary>A tool that shows its items as menu entries (recent files); a click selects one.</summary>
    public class ListTool : ToolBase
    {
        public ListTool(string key) : base(key) { }
        public ListToolItemsCollection ListToolItems { get; } = new ListToolItemsCollection();
        public int MaxItemsToDisplay { get; set; } = 10;
        public ListToolItem SelectedItem { get; set; }
    }

    /// <summary>A drop-down list of a value list's items.</summary>
    public class ComboBoxTool : ToolBase
    {
        public ComboBoxTool(string key) : base(key) { }
        public ValueList ValueList { get; set; } = new ValueList();
        public int MaxLength { get; set; }
        /// <summary>The value list's selected item (the one picked in the drop-down); null selects none.</summary>
        public object SelectedItem
        {
            get { return ValueList?.SelectedItem; }
            set { if (ValueList != null) ValueList.SelectedIndex = ValueList.ValueListItems.IndexOf(value as ValueListItem); }
        }
        public string Text { get; set; }
    }

    /// <summary>A tool whose drop-down shows a control of the form.</summary>
    public class PopupControlContainerTool : ToolBase
    {
        public PopupControlContainerTool(string key) : base(key) { }
        public Control Control { get; set; }
        internal ToolStripDropDownItem DropDown;
        public void ClosePopup() { DropDown?.HideDropDown(); }
    }

    public partial class UltraToolbar
    {
        public DockedPosition DockedPosition { get; set; } = DockedPosition.Top;
        public Point FloatingLocation { get; set; }
        public Size FloatingSize { get; set; }
    }

    public partial class UltraToolbarsManager
    {
        private int updating;
        public EventManager EventManager { get; } = new EventManager();
        public bool IsUpdating { get { return updating > 0; } }
        public void BeginUpdate() { updating++; }
        public void EndUpdate() { if (updating > 0 && --updating == 0) RequestRefresh(); }
        /// <summary>The tool last clicked, changed or right-clicked.</summary>
        public ToolBase ActiveTool { get; private set; }
        public event ToolEventHandler ToolValueChanged;
        public event BeforeToolbarListDropdownEventHandler BeforeToolbarListDropdown;
        public event ToolDropdownEventHandler AfterToolCloseup;

        internal void OnToolValueChanged(ToolBase tool)
        {
            if (!EventManager.IsEnabled(ToolbarEventIds.ToolValueChanged)) return;
            ActiveTool = Tools[tool.Key] ?? tool;
            ToolValueChanged?.Invoke(this, new ToolEventArgs(ActiveTool));
        }

        /// <summary>A right click on a toolbar: the tool under the mouse is the active one; the toolbar list
        /// (customizing) that would follow an uncancelled event is not shown.</summary>
        internal void OnBeforeToolbarListDropdown(ToolBase tool)
        {
            if (!EventManager.IsEnabled(ToolbarEventIds.BeforeToolbarListDropdown)) return;
            ActiveTool = tool;
            BeforeToolbarListDropdown?.Invoke(this, new BeforeToolbarListDropdownEventArgs());
        }
    }
}

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelSizingMode { Default, Fixed, Automatic, Spring, Adjustable }

    public partial class UltraStatusPanel
    {
        private PanelSizingMode sizingMode;
        /// <summary>Spring fills the free width of the bar; Fixed keeps the panel's width.</summary>
        public PanelSizingMode SizingMode
        {
            get { return sizingMode; }
            set { sizingMode = value; Label.Spring = value == PanelSizingMode.Spring; if (value == PanelSizingMode.Fixed) Label.AutoSize = false; }
        }
    }

    public partial class StatusPanelsCollection
    {
        public UltraStatusPanel Add(PanelStyle style) { var p = new UltraStatusPanel { Style = style }; Add(p); return p; }
    }
}

namespace Infragistics.Win.UltraWinDock
{
    public class DockablePaneSettings
    {
        public DefaultableBoolean AllowClose { get; set; }
        public Appearance Appearance { get; set; }
    }

    public partial class DockablePaneBase
    {
        /// <summary>A key given as text (panes the program adds by name).</summary>
        internal string TextKey;
    }

    public partial class DockablePanesCollection
    {
        internal DockAreaPane Owner;
        public new int Add(DockablePaneBase pane) { base.Add(pane); Owner?.Manager?.Layout(); return Count - 1; }
        public void Insert(DockablePaneBase pane, int index) { base.Insert(Math.Min(Math.Max(index, 0), Count), pane); Owner?.Manager?.Layout(); }
        public int IndexOf(string key) { return FindIndex(p => p.TextKey == key); }
    }

    /// <summary>Areas added to a manager lay their panes out there, also panes added later.</summary>
    public partial class DockAreasCollection
    {
        internal UltraDockManager Manager;
        public new void Add(DockAreaPane area) { area.Manager = Manager; area.Panes.Owner = area; base.Add(area); Manager?.Layout(); }
    }

    public partial class DockableControlPane
    {
        public DockableControlPane(Control control) { Control = control; }
        public DockableControlPane(string key, string text, Control control) { TextKey = key; Text = text; Control = control; }
        public DockablePaneSettings Settings { get; } = new DockablePaneSettings();
        /// <summary>Shows the pane and gives its control the focus.</summary>
        public void Activate() { Show(); Control?.Focus(); }
    }

    public partial class UltraDockManager
    {
        public DockablePaneSettings DefaultPaneSettings { get; } = new DockablePaneSettings();
        public ImageList ImageList { get; set; }
    }
}

namespace Infragistics.Win.UltraWinTabbedMdi
{
    public partial class TabGroupSettings { public int MaxTabWidth { get; set; } }
    public partial class TabSettings { public Appearance TabAppearance { get; } = new Appearance(); }

    public partial class UltraTabbedMdiManager
    {
        public UIElementBorderStyle SplitterBorderStyle { get; set; }
        public int SplitterWidth { get; set; }
    }
}

namespace Infragistics.Win.UltraWinToolTip
{
    public partial class UltraToolTipManager
    {
        private Control shownOn;

        /// <summary>Shows the control's tool tip (title and text) at the mouse, unless it is switched off.</summary>
        public void ShowToolTip(Control control)
        {
            var info = GetUltraToolTip(control);
            if (info.Enabled == DefaultableBoolean.False) return;
            HideToolTip();
            tip.ToolTipTitle = info.ToolTipTitle ?? "";
            var at = control.PointToClient(Cursor.Position);
            tip.Show(info.ToolTipText ?? "", control, at.X + 16, at.Y + 16);
            shownOn = control;
        }

        public void HideToolTip()
        {
            if (shownOn != null) tip.Hide(shownOn);
            shownOn = null;
        }
    }
}
