// Stand-in for Infragistics.Win.UltraWinEditors (check box, radio button, text box, option set, font name box, combo, time zone and track bar
// editors) and the value list items they show: real Windows Forms controls, only the members the callers use.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum GradientStyle { Default, None, Vertical, Horizontal, BackwardDiagonal, ForwardDiagonal, Elliptical, Rectangular, Circular, VerticalBump, HorizontalBump, GlassTop20, GlassTop37, GlassTop50 }
    public enum GradientAlignment { Default, Element, Client, Form, Container }
    public enum UIElementButtonStyle { Default, Button, Button3D, Borderless, Flat, Office2003ToolbarButton, Office2003Toolbar, Office2007RibbonButton, PopupBorderless, Popup, ScenicRibbonButton, WindowsXPButton, WindowsVistaButton, Button3DOldStyle, FlatBorderless, PopupSoft, Office2010Button, Office2013Button, VisualStudio2005StandardToolbar, VisualStudio2005Button, WindowsXPCommandButton }
    public enum DropDownStyle { Default, DropDown, DropDownList }

    /// <summary>One item of an option set or value list: a value with its display text.</summary>
    public class ValueListItem : Infragistics.Shared.SubObjectBase
    {
        public ValueListItem() { }
        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; DisplayText = displayText; }
        public object DataValue { get; set; }
        public string DisplayText { get; set; }
        public object Tag { get; set; }
        /// <summary>The look of the item; its Image (an image list index or an Image) is drawn before the text.</summary>
        public Appearance Appearance { get; set; }
        /// <summary>In an option set, a checked item gives the set its first value.</summary>
        public CheckState CheckState { get; set; }
        public override string ToString() { return DisplayText ?? Convert.ToString(DataValue); }
    }

    /// <summary>A time zone of the system, shown by its display name.</summary>
    public class TimeZoneInfo
    {
        private readonly System.TimeZoneInfo zone;
        public TimeZoneInfo(System.TimeZoneInfo zone) { this.zone = zone; }
        public TimeSpan UtcOffset { get { return zone.BaseUtcOffset; } }
        public override string ToString() { return zone.DisplayName; }
    }
}

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>A check box.</summary>
    public class UltraCheckEditor : CheckBox, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public Appearance Appearance { get; set; } = new Appearance();
        /// <summary>Kept as given; the check box looks the same checked or not.</summary>
        public Appearance CheckedAppearance { get; set; } = new Appearance();
        /// <summary>The check box's own back colour.</summary>
        public System.Drawing.Color BackColorInternal { get { return BackColor; } set { BackColor = value; } }
        public DefaultableBoolean UseOsThemes { get; set; }
    }

    /// <summary>The base of the text editor: a text box.</summary>
    public class EditorButtonControlBase : TextBox
    {
    }

    /// <summary>A text box; its value is its text.</summary>
    public class UltraTextEditor : EditorButtonControlBase, System.ComponentModel.ISupportInitialize
    {
        public UltraTextEditor() { ButtonsRight = new EditorButtonsCollection(this); }
        public ScrollBars Scrollbars { get { return ScrollBars; } set { ScrollBars = value; } }
        public void BeginInit() { }
        public void EndInit() { }
        public event EventHandler ValueChanged;
        public object Value { get { return Text; } set { Text = Convert.ToString(value); } }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); ValueChanged?.Invoke(this, e); }
        public bool ShowOverflowIndicator { get; set; }
        /// <summary>The buttons at the right edge of the text box.</summary>
        public EditorButtonsCollection ButtonsRight { get; }
        public event BeforeEditorButtonDropDownEventHandler BeforeEditorButtonDropDown;
        /// <summary>Closes the drop-downs of all its buttons.</summary>
        public void CloseEditorButtonDropDowns() { foreach (EditorButtonBase b in ButtonsRight) (b as DropDownEditorButton)?.CloseUp(); }
        internal bool OnBeforeDropDown(EditorButtonBase button)
        {
            var e = new BeforeEditorButtonDropDownEventArgs(button);
            BeforeEditorButtonDropDown?.Invoke(this, e);
            return !e.Cancel;
        }
    }

    /// <summary>A button of a text editor, shown as a small button inside its right edge.</summary>
    public class EditorButtonBase
    {
        internal readonly Button Shown = new Button { Dock = DockStyle.Right, Width = 18, Text = "...", TabStop = false, Cursor = Cursors.Default };
        public EditorButtonBase(string key) { Key = key; }
        public string Key { get; set; }
        public object Tag { get; set; }
        public UltraTextEditor Editor { get; internal set; }
    }

    /// <summary>A button that drops its control down below the editor; closing it raises AfterCloseUp.</summary>
    public class DropDownEditorButton : EditorButtonBase
    {
        private static readonly Dictionary<Control, DropDownEditorButton> owners = new Dictionary<Control, DropDownEditorButton>();
        private Control control;
        private ToolStripDropDown dropDown;
        public DropDownEditorButton(string key) : base(key) { Shown.Text = "\u25BE"; Shown.Click += (s, e) => DropDown(); }
        public Control Control
        {
            get { return control; }
            set { if (control != null) owners.Remove(control); control = value; if (value != null) owners[value] = this; }
        }
        public event EditorButtonEventHandler AfterCloseUp;
        /// <summary>The button whose drop-down shows the control.</summary>
        public static DropDownEditorButton FromControl(Control control)
        {
            DropDownEditorButton button;
            return control != null && owners.TryGetValue(control, out button) ? button : null;
        }
        public void DropDown()
        {
            if (control == null || Editor == null || !Editor.OnBeforeDropDown(this)) return;
            dropDown = new ToolStripDropDown { AutoClose = true, Padding = Padding.Empty };
            dropDown.Items.Add(new ToolStripControlHost(control) { AutoSize = false, Size = control.Size, Margin = Padding.Empty });
            dropDown.Closed += (s, e) => { dropDown.Items.Clear(); dropDown = null; AfterCloseUp?.Invoke(this, new EditorButtonEventArgs(this)); };
            dropDown.Show(Editor, new Point(0, Editor.Height));
        }
        public void CloseUp() { dropDown?.Close(); }
    }

    /// <summary>The buttons of an editor by index or key.</summary>
    public class EditorButtonsCollection : List<EditorButtonBase>
    {
        private readonly UltraTextEditor owner;
        internal EditorButtonsCollection(UltraTextEditor owner) { this.owner = owner; }
        public EditorButtonBase this[string key] { get { return Find(b => b.Key == key); } }
        public new void Add(EditorButtonBase button) { button.Editor = owner; base.Add(button); owner.Controls.Add(button.Shown); }
    }

    public class EditorButtonEventArgs : EventArgs
    {
        public EditorButtonEventArgs(EditorButtonBase button) { Button = button; }
        public EditorButtonBase Button { get; }
    }
    public delegate void EditorButtonEventHandler(object sender, EditorButtonEventArgs e);

    public class CancelableEditorButtonEventArgs : EditorButtonEventArgs
    {
        public CancelableEditorButtonEventArgs(EditorButtonBase button) : base(button) { }
        public bool Cancel { get; set; }
    }

    public class BeforeEditorButtonDropDownEventArgs : CancelableEditorButtonEventArgs
    {
        public BeforeEditorButtonDropDownEventArgs(EditorButtonBase button) : base(button) { }
    }
    public delegate void BeforeEditorButtonDropDownEventHandler(object sender, BeforeEditorButtonDropDownEventArgs e);

    /// <summary>A combo box of the installed font families; its value is the chosen name.</summary>
    public class UltraFontNameEditor : ComboBox, System.ComponentModel.ISupportInitialize
    {
        public UltraFontNameEditor()
        {
            foreach (FontFamily f in FontFamily.Families) Items.Add(f.Name);
        }
        public void BeginInit() { }
        public void EndInit() { }
        public new DropDownStyle DropDownStyle
        {
            get { return base.DropDownStyle == ComboBoxStyle.DropDownList ? Infragistics.Win.DropDownStyle.DropDownList : Infragistics.Win.DropDownStyle.DropDown; }
            set { base.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }
        public event EventHandler ValueChanged;
        public object Value { get { return Text; } set { Text = Convert.ToString(value); } }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); ValueChanged?.Invoke(this, e); }
    }

    /// <summary>The items of an option set or value list; in an option set adding or removing one rebuilds the radio buttons.</summary>
    public class ValueListItemsCollection : List<ValueListItem>
    {
        private readonly UltraOptionSet owner;
        internal ValueListItemsCollection(UltraOptionSet owner) { this.owner = owner; }
        public new int Add(ValueListItem item) { base.Add(item); owner?.Rebuild(); return Count - 1; }
        public ValueListItem Add(object dataValue) { return Add(dataValue, Convert.ToString(dataValue)); }
        public ValueListItem Add(object dataValue, string displayText) { var i = new ValueListItem(dataValue, displayText); Add(i); return i; }
        public new void AddRange(IEnumerable<ValueListItem> items) { base.AddRange(items); owner?.Rebuild(); }
        public new bool Remove(ValueListItem item) { bool r = base.Remove(item); owner?.Rebuild(); return r; }
        public void Remove(int index) { base.RemoveAt(index); owner?.Rebuild(); }
    }


    /// <summary>A column of radio buttons, one per item; Value is the data value of the checked one.</summary>
    public class UltraOptionSet : Panel, System.ComponentModel.ISupportInitialize
    {
        private readonly List<RadioButton> buttons = new List<RadioButton>();
        private object value;
        public UltraOptionSet() { Items = new ValueListItemsCollection(this); }
        public void BeginInit() { }
        public void EndInit() { Rebuild(); }
        public ValueListItemsCollection Items { get; }
        public int ItemSpacingHorizontal { get; set; }
        /// <summary>Where the first option stands.</summary>
        public Point ItemOrigin { get; set; }
        /// <summary>Kept as given; the options are drawn as plain radio buttons.</summary>
        public DefaultableBoolean UseFlatMode { get; set; }
        public int ItemSpacingVertical { get; set; }
        public int TextIndentation { get; set; }
        public Color BackColorInternal { get { return BackColor; } set { BackColor = value; } }
        public new UIElementBorderStyle BorderStyle
        {
            get { return base.BorderStyle == System.Windows.Forms.BorderStyle.None ? UIElementBorderStyle.None : UIElementBorderStyle.Solid; }
            set { base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        public event EventHandler ValueChanged;

        public object Value
        {
            get { return value; }
            set
            {
                if (Equals(this.value, value)) return;
                this.value = value;
                for (int i = 0; i < buttons.Count && i < Items.Count; i++) buttons[i].Checked = Equals(Items[i].DataValue, value);
                ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public int CheckedIndex
        {
            get { return Items.FindIndex(i => Equals(i.DataValue, value)); }
            set { Value = value >= 0 && value < Items.Count ? Items[value].DataValue : null; }
        }

        internal void Rebuild()
        {
            SuspendLayout();
            foreach (var b in buttons) { Controls.Remove(b); b.Dispose(); }
            buttons.Clear();
            int y = ItemOrigin.Y + ItemSpacingVertical;
            if (value == null)
            {
                var first = Items.Find(i => i.CheckState == CheckState.Checked);
                if (first != null) value = first.DataValue;
            }
            foreach (var item in Items)
            {
                var rb = new RadioButton { Text = item.ToString(), AutoSize = true, Location = new Point(ItemOrigin.X + ItemSpacingHorizontal, y), Checked = Equals(item.DataValue, value) };
                var it = item;
                rb.CheckedChanged += (s, e) => { if (((RadioButton)s).Checked) Value = it.DataValue; };
                buttons.Add(rb);
                Controls.Add(rb);
                y += rb.PreferredSize.Height + ItemSpacingVertical;
            }
            ResumeLayout();
        }
    }

    /// <summary>The items of a combo editor, typed as value list items.</summary>
    public class ComboEditorItems : System.Collections.IEnumerable
    {
        private readonly ComboBox.ObjectCollection items;
        internal ComboEditorItems(ComboBox owner) { items = owner.Items; }
        public int Count { get { return items.Count; } }
        public ValueListItem this[int index] { get { return (ValueListItem)items[index]; } }
        public void Add(ValueListItem item) { items.Add(item); }
        public ValueListItem Add(object dataValue) { var item = new ValueListItem(dataValue, Convert.ToString(dataValue)); items.Add(item); return item; }
        public void AddRange(ValueListItem[] range) { items.AddRange(range); }
        public void Clear() { items.Clear(); }
        public System.Collections.IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    /// <summary>A combo box of value list items, each drawn with its appearance image (from ImageList) before its text.</summary>
    public class UltraComboEditor : ComboBox, System.ComponentModel.ISupportInitialize
    {
        public UltraComboEditor() { Items = new ComboEditorItems(this); DrawMode = DrawMode.OwnerDrawFixed; }
        /// <summary>The look of the editor; a plain combo box has one look.</summary>
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public new ComboEditorItems Items { get; }
        public event EventHandler SelectionChanged;
        /// <summary>Raised with SelectionChanged: the value is the selected item's.</summary>
        public event EventHandler ValueChanged;
        protected override void OnSelectedIndexChanged(EventArgs e) { base.OnSelectedIndexChanged(e); SelectionChanged?.Invoke(this, e); ValueChanged?.Invoke(this, e); }
        public ImageList ImageList { get; set; }
        public Color ImageTransparentColor { get; set; }
        public new DropDownStyle DropDownStyle
        {
            get { return base.DropDownStyle == ComboBoxStyle.DropDownList ? Infragistics.Win.DropDownStyle.DropDownList : Infragistics.Win.DropDownStyle.DropDown; }
            set { base.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= base.Items.Count) return;
            object item = base.Items[e.Index];
            int x = e.Bounds.Left;
            Appearance a = item is ValueListItem v ? v.Appearance : null;
            Image image = a == null ? null : a.Image as Image;
            if (image == null && a != null && a.Image is int i && ImageList != null && i >= 0 && i < ImageList.Images.Count) image = ImageList.Images[i];
            if (image != null)
            {
                var bmp = new Bitmap(image);
                if (!ImageTransparentColor.IsEmpty) bmp.MakeTransparent(ImageTransparentColor);
                e.Graphics.DrawImage(bmp, x, e.Bounds.Top, e.Bounds.Height, e.Bounds.Height);
                bmp.Dispose();
                x += e.Bounds.Height + 2;
            }
            TextRenderer.DrawText(e.Graphics, Convert.ToString(item), e.Font, new Point(x, e.Bounds.Top), e.ForeColor);
            e.DrawFocusRectangle();
        }
    }

    /// <summary>A combo editor filled with the system's time zones; each item's value is a TimeZoneInfo.</summary>
    public class UltraTimeZoneEditor : UltraComboEditor
    {
        public UltraTimeZoneEditor()
        {
            DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            foreach (System.TimeZoneInfo z in System.TimeZoneInfo.GetSystemTimeZones())
            {
                var info = new Infragistics.Win.TimeZoneInfo(z);
                Items.Add(new ValueListItem(info, info.ToString()));
            }
        }
    }

    /// <summary>A track bar: MinValue/MaxValue are the range, ValueObject the value as an object.</summary>
    public class UltraTrackBar : TrackBar
    {
        public int MinValue { get { return Minimum; } set { Minimum = value; } }
        public int MaxValue { get { return Maximum; } set { Maximum = value; } }
        public object ValueObject { get { return Value; } set { Value = Convert.ToInt32(value); } }
    }

    /// <summary>A radio button; with a group manager it clears the other buttons of its group, wherever they stand.</summary>
    public class UltraRadioButton : RadioButton
    {
        private UltraRadioButtonGroupManager groupManager;
        public UltraRadioButtonGroupManager GroupManager
        {
            get { return groupManager; }
            set { groupManager?.Buttons.Remove(this); groupManager = value; groupManager?.Buttons.Add(this); AutoCheck = value == null; }
        }
        protected override void OnClick(EventArgs e) { if (groupManager != null) Checked = true; base.OnClick(e); }
        protected override void OnCheckedChanged(EventArgs e)
        {
            if (Checked && groupManager != null) foreach (UltraRadioButton b in groupManager.Buttons) if (b != this) b.Checked = false;
            base.OnCheckedChanged(e);
        }
    }

    /// <summary>The group of radio buttons of which one is checked.</summary>
    public class UltraRadioButtonGroupManager : System.ComponentModel.Component
    {
        public UltraRadioButtonGroupManager() { }
        public UltraRadioButtonGroupManager(System.ComponentModel.IContainer container) { container.Add(this); }
        internal List<UltraRadioButton> Buttons { get; } = new List<UltraRadioButton>();
    }
}

namespace Infragistics.Win
{
    using Infragistics.Win.UltraWinEditors;

    public enum ValueListSortStyle { None, Ascending, Descending }

    /// <summary>The items a drop-down offers and how they are sorted.</summary>
    public class ValueList
    {
        public ValueList() { ValueListItems = new ValueListItemsCollection(null); }
        public ValueList(int key) : this() { }
        public ValueListItemsCollection ValueListItems { get; }
        public ValueListSortStyle SortStyle { get; set; }
        public int SelectedIndex { get; set; } = -1;
        /// <summary>The item at SelectedIndex, null when none is selected.</summary>
        public ValueListItem SelectedItem { get { return SelectedIndex >= 0 && SelectedIndex < ValueListItems.Count ? ValueListItems[SelectedIndex] : null; } }
        public int DropDownListWidth { get; set; }
        public int MaxDropDownItems { get; set; }
    }
}
