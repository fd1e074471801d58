// Stand-in for Infragistics.Win.UltraWinStatusBar: a Windows Forms status strip whose panels are keyed labels.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum ViewStyle { Default, Standard, Office2003, Office2007, VisualStudio2005, XP }
    public enum PanelStyle { Text, AutoStatusText, Progress, Date, Time, KeyState, ControlContainer }

    public class ProgressBarInfo { public int Value { get; set; } public int Minimum { get; set; } public int Maximum { get; set; } = 100; }
    public class KeyStateInfo { public string Key { get; set; } }

    public partial class UltraStatusPanel
    {
        internal readonly ToolStripStatusLabel Label = new ToolStripStatusLabel { TextAlign = System.Drawing.ContentAlignment.MiddleLeft };
        public string Key { get; set; }
        public string Text { get { return Label.Text; } set { Label.Text = value; } }
        public int Width { get { return Label.Width; } set { Label.AutoSize = false; Label.Width = value; } }
        public bool Visible { get { return Label.Visible; } set { Label.Visible = value; } }
        /// <summary>
        /// Only stored: a Progress, Date, Time or KeyState panel still shows its plain Text here,
        /// whereas Infragistics draws a progress bar, the date, the time or the key state for these
        /// styles.
        /// </summary>
        public PanelStyle Style { get; set; }
        public string ForceApplyResources { get; set; }
        public ProgressBarInfo ProgressBarInfo { get; } = new ProgressBarInfo();
        public KeyStateInfo KeyStateInfo { get; } = new KeyStateInfo();
    }

    public partial class StatusPanelsCollection : List<UltraStatusPanel>
    {
        private readonly UltraStatusBar owner;
        internal StatusPanelsCollection(UltraStatusBar owner) { this.owner = owner; }
        public UltraStatusPanel this[string key] { get { return Find(p => p.Key == key); } }
        public new void Add(UltraStatusPanel p) { base.Add(p); owner.Items.Add(p.Label); }
        public UltraStatusPanel Add(string key) { var p = new UltraStatusPanel { Key = key }; Add(p); return p; }
        public new void AddRange(IEnumerable<UltraStatusPanel> panels) { foreach (var p in panels) Add(p); }
    }

    public class UltraStatusBar : StatusStrip, ISupportInitialize
    {
        public UltraStatusBar() { Panels = new StatusPanelsCollection(this); Dock = DockStyle.Bottom; }
        public StatusPanelsCollection Panels { get; }
        public ViewStyle ViewStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
