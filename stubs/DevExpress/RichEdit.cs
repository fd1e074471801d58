// Stand-in for DevExpress.XtraRichEdit and DevExpress.XtraEditors: the rich text editor is a Windows Forms rich text
// box; the bar controller runs the editing commands a rich text box has for the items bound to it.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraRichEdit.UI;

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Glyph, Close, Right, Left, Up, Down, OK, Plus, Minus, Redo, Undo, Delete, Search, Clear, Separator, Combo, Ellipsis, SpinUp, SpinDown, SpinRight, SpinLeft, DropDown }
    public class EditorButton
    {
        public EditorButton() { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; }
        public ButtonPredefines Kind { get; set; }
    }
}

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItem : Component, ISupportInitialize
    {
        public string Name { get; set; }
        public bool AutoHeight { get; set; }
        public List<Controls.EditorButton> Buttons { get; } = new List<Controls.EditorButton>();
        public void BeginInit() { }
        public void EndInit() { }
    }
    public class RepositoryItemFontEdit : RepositoryItem { }
}

namespace DevExpress.XtraRichEdit.Design
{
    public class RepositoryItemRichEditFontSizeEdit : DevExpress.XtraEditors.Repository.RepositoryItem
    {
        public object Control { get; set; }
    }
}

namespace DevExpress.XtraRichEdit.Forms.Design
{
    public class RepositoryItemBorderLineStyle : DevExpress.XtraEditors.Repository.RepositoryItem { public object Control { get; set; } }
    public class RepositoryItemBorderLineWeight : DevExpress.XtraEditors.Repository.RepositoryItem { public object Control { get; set; } }
    public class RepositoryItemFloatingObjectOutlineWeight : DevExpress.XtraEditors.Repository.RepositoryItem { public object Control { get; set; } }
}

namespace DevExpress.XtraRichEdit.Commands
{
    public enum RichEditCommandId { None, InsertTableOfFigures, InsertTableOfTables, InsertTableOfEquations, InsertFiguresCaption, InsertTablesCaption, InsertEquationsCaption }
}

namespace DevExpress.XtraRichEdit
{
    /// <summary>The rich text editor.</summary>
    public class RichEditControl : RichTextBox
    {
        public LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new LookAndFeel.UserLookAndFeel();
        public object MenuManager { get; set; }
        public Office.DocumentUnit Unit { get; set; }
        public bool LoadDocument(string fileName) { LoadFile(fileName, fileName.EndsWith(".rtf", StringComparison.OrdinalIgnoreCase) ? RichTextBoxStreamType.RichText : RichTextBoxStreamType.PlainText); return true; }
        public void SaveDocument(string fileName) { SaveFile(fileName, RichTextBoxStreamType.RichText); }
    }
}

namespace DevExpress.XtraRichEdit.UI
{
    public class BarItemsCollection : System.Collections.ObjectModel.Collection<BarItem>
    {
        internal Action<BarItem> Added;
        protected override void InsertItem(int index, BarItem item) { base.InsertItem(index, item); Added?.Invoke(item); }
    }

    /// <summary>Binds the bar items to the editor: a click on an item runs its command on the editor.</summary>
    public class RichEditBarController : Component, ISupportInitialize
    {
        private RichEditControl control;
        public RichEditBarController() { BarItems = new BarItemsCollection { Added = item => item.ItemClick += (s, e) => Run(item) }; }
        public RichEditBarController(IContainer container) : this() { container?.Add(this); }
        public BarItemsCollection BarItems { get; }
        public RichEditControl Control { get { return control; } set { control = value; } }
        public RichEditControl RichEditControl { get { return control; } set { control = value; } }
        public void BeginInit() { }
        public void EndInit() { }

        private void Run(BarItem item)
        {
            var c = control;
            if (c == null) return;
            if (item is UndoItem) c.Undo();
            else if (item is RedoItem) c.Redo();
            else if (item is CutItem) c.Cut();
            else if (item is CopyItem) c.Copy();
            else if (item is PasteItem) c.Paste();
            else if (item is ToggleFontBoldItem) Toggle(c, FontStyle.Bold);
            else if (item is ToggleFontItalicItem) Toggle(c, FontStyle.Italic);
            else if (item is ToggleFontUnderlineItem) Toggle(c, FontStyle.Underline);
            else if (item is ToggleFontStrikeoutItem) Toggle(c, FontStyle.Strikeout);
            else if (item is ToggleParagraphAlignmentLeftItem) c.SelectionAlignment = HorizontalAlignment.Left;
            else if (item is ToggleParagraphAlignmentCenterItem) c.SelectionAlignment = HorizontalAlignment.Center;
            else if (item is ToggleParagraphAlignmentRightItem) c.SelectionAlignment = HorizontalAlignment.Right;
            else if (item is ToggleBulletedListItem) c.SelectionBullet = !c.SelectionBullet;
            else if (item is FileNewItem) c.Clear();
            else if (item is FileOpenItem)
            {
                using (var d = new OpenFileDialog { Filter = "Rich Text (*.rtf)|*.rtf|Text (*.txt)|*.txt" })
                    if (d.ShowDialog() == DialogResult.OK) c.LoadDocument(d.FileName);
            }
            else if (item is FileSaveItem || item is FileSaveAsItem)
            {
                using (var d = new SaveFileDialog { Filter = "Rich Text (*.rtf)|*.rtf" })
                    if (d.ShowDialog() == DialogResult.OK) c.SaveDocument(d.FileName);
            }
        }

        private static void Toggle(RichTextBox c, FontStyle style)
        {
            var f = c.SelectionFont ?? c.Font;
            c.SelectionFont = new Font(f, f.Style ^ style);
        }
    }
}
