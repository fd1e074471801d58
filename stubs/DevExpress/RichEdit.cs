// Stand-in for DevExpress.XtraRichEdit and DevExpress.XtraEditors: the rich text editor is a Windows Forms rich text
// box that loads and saves .docx (the paragraphs' text) and exports its text as a PDF; the bar
// controller runs the editing commands a rich text box has for the items bound to it.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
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
        /// <summary>
        /// Any name not ending in .rtf loads as plain text here, unlike DevExpress, which picks the
        /// format from the extension.
        /// </summary>
        public bool LoadDocument(string fileName) { LoadFile(fileName, fileName.EndsWith(".rtf", StringComparison.OrdinalIgnoreCase) ? RichTextBoxStreamType.RichText : RichTextBoxStreamType.PlainText); return true; }
        /// <summary>
        /// Always writes RTF, unlike DevExpress, which saves in the format the extension names.
        /// </summary>
        public void SaveDocument(string fileName) { SaveFile(fileName, RichTextBoxStreamType.RichText); }

        private static readonly XNamespace W = "http://schemas.openxmlformats.org/wordprocessingml/2006/main";

        /// <summary>Loads a .docx (OpenXml) as the text of its paragraphs, one a line.</summary>
        public bool LoadDocument(string fileName, DocumentFormat format)
        {
            // The format argument is ignored and only the paragraphs' text is read, so formatting,
            // tables and images are dropped; DevExpress loads the whole document.
            using (var zip = ZipFile.OpenRead(fileName))
            using (var s = zip.GetEntry("word/document.xml").Open())
                Lines = XDocument.Load(s).Descendants(W + "p").Select(p => string.Concat(p.Descendants(W + "t").Select(t => t.Value))).ToArray();
            return true;
        }

        /// <summary>Saves the document as a .docx (OpenXml) of one paragraph a line (its text only).</summary>
        public void SaveDocument(string fileName, DocumentFormat format)
        {
            // Only the text is written, one unstyled paragraph per line, and the format argument
            // is ignored, where DevExpress saves the full formatting.
            const string package = "http://schemas.openxmlformats.org/package/2006/";
            var parts = new Dictionary<string, XElement>
            {
                ["[Content_Types].xml"] = XElement.Parse("<Types xmlns='" + package + "content-types'><Default Extension='rels' ContentType='application/vnd.openxmlformats-package.relationships+xml'/>"
                    + "<Default Extension='xml' ContentType='application/xml'/><Override PartName='/word/document.xml' ContentType='application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml'/></Types>"),
                ["_rels/.rels"] = XElement.Parse("<Relationships xmlns='" + package + "relationships'><Relationship Id='rId1' Target='word/document.xml' "
                    + "Type='http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument'/></Relationships>"),
                ["word/document.xml"] = new XElement(W + "document", new XAttribute(XNamespace.Xmlns + "w", W), new XElement(W + "body",
                    Lines.Select(l => new XElement(W + "p", new XElement(W + "r", new XElement(W + "t", new XAttribute(XNamespace.Xml + "space", "preserve"), l))))))
            };
            File.Delete(fileName);
            using (var zip = ZipFile.Open(fileName, ZipArchiveMode.Create))
                foreach (var part in parts)
                    using (var s = zip.CreateEntry(part.Key).Open()) part.Value.Save(s);
        }

        /// <summary>Writes the text as a PDF (stubs/PDF's text writer), a line wider than the page wrapped at a space.</summary>
        public void ExportToPdf(string fileName)
        {
            // DevExpress exports the formatted pages, but this stub wraps plain text at 80
            // characters. For example, a 100-character line whose last space in range is at 70
            // gives 70 characters, then the 29 after that space.
            const int width = 80;
            var lines = new List<string>();
            foreach (var line in Lines)
            {
                var rest = line;
                for (int cut; rest.Length > width; rest = rest.Substring(cut).TrimStart())
                {
                    cut = rest.LastIndexOf(' ', width);
                    if (cut <= 0) cut = width;
                    lines.Add(rest.Substring(0, cut));
                }
                lines.Add(rest);
            }
            PdfEngine.TextPdf.Write(fileName, lines);
        }
    }

    public enum DocumentFormat { OpenXml }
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
            // Only the item types below do anything and any other item's click is ignored, whereas
            // DevExpress runs each item's command.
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
                // Save asks for a name every time, unlike DevExpress, which saves an already named
                // document to its file.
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
