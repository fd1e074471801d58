// Stand-in for Infragistics.Win.Misc.UltraExpandableGroupBox and its panel: a real Windows Forms
// group box that collapses to its header and expands back to ExpandedSize; only the members the
// callers use.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    /// <summary>
    /// A group box whose content can be collapsed: collapsed it keeps only its header's height and
    /// hides its panels; expanded it takes ExpandedSize again.
    /// </summary>
    public class UltraExpandableGroupBox : GroupBox, System.ComponentModel.ISupportInitialize
    {
        private bool expanded = true;
        private Size expandedSize;

        public void BeginInit() { }
        public void EndInit() { }

        public GroupBoxHeaderPosition HeaderPosition { get; set; }
        public GroupBoxViewStyle ViewStyle { get; set; }
        public UIElementBorderStyle HeaderBorderStyle { get; set; }
        public GroupBoxBorderStyle BorderStyle { get; set; }
        public Appearance ContentAreaAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        public GroupBoxExpansionIndicator ExpansionIndicator { get; set; }
        /// <summary>Raised before the box collapses or expands; cancelling keeps its state.</summary>
        public event System.ComponentModel.CancelEventHandler ExpandedStateChanging;
        public event System.EventHandler ExpandedStateChanged;

        /// <summary>
        /// The size the box takes when expanded; set while expanded, it resizes the box at once.
        /// </summary>
        public Size ExpandedSize
        {
            get { return expandedSize; }
            set
            {
                expandedSize = value;
                if (expanded)
                    Size = value;
            }
        }

        /// <summary>
        /// Collapsing shrinks the box to its header (the font height plus the frame) and hides
        /// its child controls; expanding shows them and restores ExpandedSize.
        /// </summary>
        public bool Expanded
        {
            get { return expanded; }
            set
            {
                if (expanded == value)
                    return;
                var changing = new System.ComponentModel.CancelEventArgs();
                ExpandedStateChanging?.Invoke(this, changing);
                if (changing.Cancel)
                    return;
                if (expanded)
                    expandedSize = Size;
                expanded = value;
                foreach (Control child in Controls)
                    child.Visible = value;
                Size = value ? expandedSize : new Size(Width, Font.Height + 8);
                ExpandedStateChanged?.Invoke(this, System.EventArgs.Empty);
            }
        }

        /// <summary>A click on the header collapses or expands the box, as its expansion indicator does.</summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Left && e.Y < Font.Height + 8)
                Expanded = !Expanded;
        }
    }

    public enum GroupBoxExpansionIndicator { Default, None, Near, Far, Expanded }

    /// <summary>The content panel of an expandable group box.</summary>
    public class UltraExpandableGroupBoxPanel : Panel
    {
    }
}
