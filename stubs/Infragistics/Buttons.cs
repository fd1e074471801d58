// Stand-in for Infragistics.Win.Misc buttons, labels and the pop-up container: real Windows Forms controls,
// only the members the callers use.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum GroupBoxBorderStyle { Default, None, Rectangular3D, RectangularDouble, RectangularSolid, RectangularInset, RoundedEtched, HeaderDouble, HeaderSolid, Rounded, RectangularDoubleSolid, RoundedSoftBorder }
    public enum SplitButtonDisplayStyle { Default, DropDownButtonOnly, SplitButton, DropDownListOnly }
    public enum SplitButtonStyle { Default, PopupMenu, Popup }

    /// <summary>A push button; its appearance image is shown beside the text.</summary>
    public class UltraButton : Button
    {
        private Appearance appearance = new Appearance();
        public Appearance Appearance
        {
            get { return appearance; }
            // The image is copied only when Appearance is assigned, so a later change to its Image
            // is not shown. In Infragistics, appearance changes repaint the control.
            set { appearance = value ?? new Appearance(); if (appearance.Image is Image img) Image = img; }
        }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public Size ImageSize { get; set; }
        public Color ImageTransparentColor { get; set; }
        public DefaultableBoolean UseHotTracking { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool AcceptsFocus { get { return GetStyle(ControlStyles.Selectable); } set { SetStyle(ControlStyles.Selectable, value); } }
        public bool ShowFocusRect { get; set; }
        public bool WrapText { get; set; }
        public bool UseAppStyling { get; set; }
    }

    /// <summary>The base of the label: a label with an appearance.</summary>
    public class ControlBase : Label
    {
        public Appearance Appearance { get; set; } = new Appearance();
    }

    /// <summary>A label.</summary>
    public class UltraLabel : ControlBase
    {
        /// <summary>Kept as given; the stand-in draws the label's own border.</summary>
        public UIElementBorderStyle BorderStyleInner { get; set; }
        public bool WrapText { get; set; }
        public bool UseAppStyling { get; set; }
    }

    /// <summary>Shows a control in a drop-down below a given point or control and closes it again.</summary>
    public class UltraPopupControlContainer : Component, IPopupItem
    {
        private ToolStripDropDown dropDown;
        public UltraPopupControlContainer() { }
        public UltraPopupControlContainer(IContainer container) { container?.Add(this); }
        public Control PopupControl { get; set; }
        public bool IsDisplayed { get { return dropDown != null && dropDown.Visible; } }
        public event CancelEventHandler Opening;
        public event EventHandler Opened;
        public event EventHandler Closed;

        public void Show(Control owner, Point location)
        {
            if (PopupControl == null) return;
            var e = new CancelEventArgs();
            Opening?.Invoke(this, e);
            if (e.Cancel) return;
            if (dropDown == null)
            {
                dropDown = new ToolStripDropDown { Padding = Padding.Empty };
                dropDown.Closed += (s, a) => Closed?.Invoke(this, EventArgs.Empty);
            }
            dropDown.Items.Clear();
            dropDown.Items.Add(new ToolStripControlHost(PopupControl) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = PopupControl.Size });
            if (owner != null) dropDown.Show(owner, owner.PointToClient(location)); else dropDown.Show(location);
            Opened?.Invoke(this, EventArgs.Empty);
        }
        public void Show(Control owner) { if (owner != null) Show(owner, owner.PointToScreen(new Point(0, owner.Height))); }
        public void Close() { dropDown?.Close(); }
    }

    /// <summary>A button that opens its pop-up item (a pop-up container) below itself.</summary>
    public class UltraDropDownButton : UltraButton
    {
        public object PopupItem { get; set; }
        public SplitButtonDisplayStyle Style { get; set; }
        public Control PopupControl { get { return (PopupItem as UltraPopupControlContainer)?.PopupControl; } }
        public event EventHandler DroppingDown;
        /// <summary>
        /// Style is ignored: every click raises DroppingDown and opens the pop-up, whereas in
        /// Infragistics a split button drops down only from its arrow part.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            DroppingDown?.Invoke(this, e);
            (PopupItem as UltraPopupControlContainer)?.Show(this);
        }
        public void CloseUp() { (PopupItem as UltraPopupControlContainer)?.Close(); }
    }
}
