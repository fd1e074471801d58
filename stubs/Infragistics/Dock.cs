// Stand-in for Infragistics.Win.UltraWinDock: dockable panes. An open pane shows its control in its window (a panel),
// in a panel docked to the host's edge given by its dock area (the open panes of one area one below the other); a closed
// pane shows nothing. As in the docking layout, a pane control's Parent is its window and Parent.Parent the docked
// area, whose width a control may set.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
    public enum DockedLocation { Floating, DockedLeft, DockedRight, DockedTop, DockedBottom }
    public enum ChildPaneStyle { Default, VerticalSplit, HorizontalSplit, TabGroup, SlidingGroup }
    public enum CaptionStyle { Default, Standard, VisualStudio2005, Office2007 }
    public enum WindowStyle { Standard, VisualStudio2005, VS2005Document, Office2007, Office2003 }

    public partial class DockablePaneBase
    {
        public DockablePaneBase() { Key = Guid.NewGuid(); }
        public Guid Key { get; set; }
        public Size Size { get; set; }
        public string Text { get; set; }
        internal UltraDockManager Manager;
    }

    public partial class DockablePanesCollection : List<DockablePaneBase>
    {
        public new void AddRange(IEnumerable<DockablePaneBase> panes) { base.AddRange(panes); }
    }

    public partial class DockableControlPane : DockablePaneBase
    {
        private bool closed;
        internal DockAreaPane Area;
        internal DockableWindow Window;
        public DockableControlPane() { }
        /// <summary>
        /// Only the key is kept; the parent keys and indexes, which Infragistics uses to place the
        /// pane, are ignored.
        /// </summary>
        public DockableControlPane(Guid key, Guid parentKey, int floatingIndex, Guid dockedParentKey, int dockedIndex) { Key = key; }
        public Control Control { get; set; }
        /// <summary>
        /// Pinned is kept but ignored: an unpinned pane still shows docked here, not as an
        /// auto-hidden tab as in Infragistics.
        /// </summary>
        public bool Pinned { get; set; } = true;
        public Size FlyoutSize { get; set; }
        public Rectangle OriginalControlBounds { get; set; }
        /// <summary>
        /// Manager is set only when ControlPanes is read, so before that a change here is not
        /// shown, unlike Infragistics.
        /// </summary>
        public bool Closed { get { return closed; } set { closed = value; Manager?.Layout(); } }
        public void Close() { Closed = true; }
        public void Show() { Closed = false; }
    }

    public class DockAreaPane : DockablePaneBase
    {
        public DockAreaPane() { }
        public DockAreaPane(DockedLocation location) { DockedLocation = location; }
        public DockAreaPane(DockedLocation location, Guid key) : this(location) { Key = key; }
        public DockedLocation DockedLocation { get; set; }
        public ChildPaneStyle ChildPaneStyle { get; set; }
        public Guid DockedBefore { get; set; }
        public Point FloatingLocation { get; set; }
        public int SelectedTabIndex { get; set; }
        public DockablePanesCollection Panes { get; } = new DockablePanesCollection();
        internal Panel Host;
    }

    public partial class DockAreasCollection : List<DockAreaPane>
    {
        public new void AddRange(IEnumerable<DockAreaPane> areas) { foreach (var a in areas) Add(a); }
    }

    public class ControlPanesCollection : List<DockableControlPane>
    {
        public DockableControlPane this[Control control] { get { return Find(p => p.Control == control); } }
    }

    public partial class UltraDockManager : Component, ISupportInitialize
    {
        private bool visible = true, initializing;
        public UltraDockManager() { DockAreas = new DockAreasCollection { Manager = this }; }
        public UltraDockManager(IContainer container) : this() { container?.Add(this); }
        public DockAreasCollection DockAreas { get; }
        public ControlPanesCollection ControlPanes
        {
            get
            {
                var list = new ControlPanesCollection();
                foreach (var a in DockAreas)
                    foreach (var p in a.Panes)
                        if (p is DockableControlPane c) { c.Manager = this; c.Area = a; list.Add(c); }
                return list;
            }
        }
        public ContainerControl HostControl { get; set; }
        public CaptionStyle CaptionStyle { get; set; }
        public bool CompressUnpinnedTabs { get; set; }
        public bool ShowCloseButton { get; set; }
        public DefaultableBoolean ShowMenuButton { get; set; }
        public WindowStyle WindowStyle { get; set; }
        public bool Visible { get { return visible; } set { visible = value; Layout(); } }
        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; Layout(); }

        /// <summary>Puts the control of each open pane into a panel docked to its area's edge of the host.</summary>
        internal void Layout()
        {
            if (initializing || HostControl == null) return;
            foreach (var pane in ControlPanes)
            {
                var area = pane.Area;
                // A floating area's panes are never shown in this stub, where Infragistics shows
                // them in a floating window.
                bool show = visible && !pane.Closed && pane.Control != null && area.DockedLocation != DockedLocation.Floating;
                if (pane.Control == null) continue;
                if (show)
                {
                    if (area.Host == null)
                    {
                        area.Host = new Panel { Size = area.Size.IsEmpty ? new Size(200, 100) : area.Size };
                        area.Host.Dock = area.DockedLocation == DockedLocation.DockedLeft ? DockStyle.Left
                            : area.DockedLocation == DockedLocation.DockedRight ? DockStyle.Right
                            : area.DockedLocation == DockedLocation.DockedTop ? DockStyle.Top : DockStyle.Bottom;
                        HostControl.Controls.Add(area.Host);
                    }
                    if (pane.Window == null) pane.Window = new DockableWindow { Owner = this };
                    pane.Control.Dock = DockStyle.Fill;
                    if (pane.Control.Parent != pane.Window) pane.Window.Controls.Add(pane.Control);
                    if (pane.Window.Parent != area.Host) area.Host.Controls.Add(pane.Window);
                    pane.Control.Visible = true;
                    pane.Window.Visible = true;
                    area.Host.Visible = true;
                }
                else
                {
                    pane.Control.Visible = false;
                    if (pane.Window != null) pane.Window.Visible = false;
                    if (area.Host != null)
                    {
                        bool any = false;
                        foreach (Control c in area.Host.Controls) any |= c.Visible;
                        area.Host.Visible = any;
                    }
                }
            }
            // the open panes of an area split it, one below the other in their order, the last filling the rest
            foreach (var area in DockAreas)
            {
                if (area.Host == null) continue;
                var shown = area.Panes.FindAll(p => p is DockableControlPane c && visible && !c.Closed && c.Control != null && c.Window != null && c.Window.Parent == area.Host);
                for (int i = 0; i < shown.Count; i++)
                {
                    var control = ((DockableControlPane)shown[i]).Window;
                    bool last = i == shown.Count - 1;
                    control.Dock = last ? DockStyle.Fill : DockStyle.Top;
                    // Panes share the height evenly whatever the ChildPaneStyle. For example,
                    // three panes in a 300-pixel host get 100, 100 and the rest, where
                    // Infragistics would show a TabGroup as tabs.
                    if (!last) control.Height = area.Host.Height / shown.Count;
                    control.BringToFront();
                }
            }
        }
    }

    /// <summary>The edge strips and windows of the docking layout; the stand-in shows panes in its own panels, so these stay empty.</summary>
    public class DockAreaControl : Panel
    {
        public DockAreaControl() { Size = Size.Empty; Visible = false; }
        public UltraDockManager Owner { get; set; }
    }
    public class AutoHideControl : DockAreaControl { }
    public class UnpinnedTabArea : DockAreaControl { }
    public class WindowDockingArea : DockAreaControl { }
    public class DockableWindow : DockAreaControl { }
}
