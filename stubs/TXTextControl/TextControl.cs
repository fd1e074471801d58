// Stand-in for the word processing control: a Windows Forms rich text box. It loads and saves rich text and plain
// text (other formats are read as text; PDF is written as a text PDF); it has no tables or embedded images, so the
// table and image collections find none. Only the members the callers use.
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace TXTextControl
{
    public enum EditMode { Edit, ReadAndSelect, ReadOnly }
    public enum StreamType { All, RichTextFormat, PlainText, MSWord, WordprocessingML, AdobePDF, HTMLFormat }
    public enum HorizontalAlignment { Left, Center, Right }
    public enum ImageInsertionMode { AsCharacter, DisplaceText, AboveTheText, BelowTheText }
    public enum TableAddPosition { Before, After }
    public enum RulerBarAlignment { Top, Left }

    public class Selection
    {
        private readonly RichTextBox box;
        internal Selection(RichTextBox box) { this.box = box; }
        public string Text { get { return box.SelectedText; } set { box.SelectedText = value; } }
    }

    public class Image { public string FileName { get; set; } }

    public class ImageCollection
    {
        public Image GetItem() { return null; }
        public bool Add(Image image, HorizontalAlignment alignment, int textPosition, ImageInsertionMode mode) { return false; }
    }

    public class TableCell { public void Select() { } }
    public class TableRow { public void Select() { } }

    public class TableRowCollection
    {
        public bool CanAdd { get { return false; } }
        public bool CanRemove { get { return false; } }
        public bool Add(TableAddPosition position, int count) { return false; }
        public bool Remove() { return false; }
        public TableRow GetItem() { return null; }
    }

    public class TableColumnCollection
    {
        public bool CanAdd { get { return false; } }
        public bool CanRemove { get { return false; } }
        public bool Add(TableAddPosition position) { return false; }
        public bool Remove() { return false; }
    }

    public class TableCellCollection { public TableCell GetItem() { return null; } }

    public class Table
    {
        public TableRowCollection Rows { get; } = new TableRowCollection();
        public TableColumnCollection Columns { get; } = new TableColumnCollection();
        public TableCellCollection Cells { get; } = new TableCellCollection();
        public bool CanSplit { get { return false; } }
        public bool CanMergeCells { get { return false; } }
        public bool CanSplitCells { get { return false; } }
        public bool Split(TableAddPosition position) { return false; }
        public void Select() { }
        public void MergeCells() { }
        public void SplitCells() { }
    }

    public class TableCollection
    {
        public bool GridLines { get; set; } = true;
        public bool CanAdd { get { return false; } }
        public Table GetItem() { return null; }
        public bool Add() { return false; }
        public bool Remove() { return false; }
    }

    public class ButtonBar : ToolStrip { }
    public class StatusBar : StatusStrip { }
    public class RulerBar : Panel
    {
        public RulerBarAlignment Alignment { get; set; }
    }

    public class TextControl : RichTextBox
    {
        public TextControl() { Selection = new Selection(this); }
        /// <summary>
        /// ReadAndSelect and ReadOnly both become the rich text box's read-only state here, so the
        /// getter can only report Edit or ReadOnly, whereas TX Text Control keeps ReadAndSelect
        /// apart from ReadOnly.
        /// </summary>
        public EditMode EditMode { get { return ReadOnly ? EditMode.ReadOnly : EditMode.Edit; } set { ReadOnly = value != EditMode.Edit; } }
        public ButtonBar ButtonBar { get; set; }
        public RulerBar RulerBar { get; set; }
        public RulerBar VerticalRulerBar { get; set; }
        public StatusBar StatusBar { get; set; }
        public new Selection Selection { get; }
        public ImageCollection Images { get; } = new ImageCollection();
        public TableCollection Tables { get; } = new TableCollection();

        public void Load(string fileName, StreamType type)
        {
            if (type == StreamType.RichTextFormat || IsRtf(fileName)) LoadFile(fileName, RichTextBoxStreamType.RichText);
            else Text = File.ReadAllText(fileName);
        }

        public void Load(StreamType type)
        {
            using (var d = new OpenFileDialog { Filter = "Rich Text (*.rtf)|*.rtf|All files (*.*)|*.*" })
                if (d.ShowDialog() == DialogResult.OK) Load(d.FileName, StreamType.All);
        }

        public void Save(string fileName, StreamType type)
        {
            if (type == StreamType.AdobePDF) PdfEngine.TextPdf.Write(fileName, new List<string>(Lines));
            else if (type == StreamType.PlainText) File.WriteAllText(fileName, Text);
            else SaveFile(fileName, RichTextBoxStreamType.RichText);
        }

        public void Save(StreamType type)
        {
            using (var d = new SaveFileDialog { Filter = type == StreamType.AdobePDF ? "PDF (*.pdf)|*.pdf" : "Rich Text (*.rtf)|*.rtf" })
                if (d.ShowDialog() == DialogResult.OK) Save(d.FileName, type);
        }

        public void FontDialog()
        {
            using (var d = new System.Windows.Forms.FontDialog { Font = SelectionFont ?? Font })
                if (d.ShowDialog() == DialogResult.OK) SelectionFont = d.Font;
        }

        /// <summary>
        /// The three dialog methods here are empty and show nothing, whereas TX Text Control opens
        /// its paragraph, image and table format dialogs.
        /// </summary>
        public void ParagraphFormatDialog() { }
        public void ImageAttributesDialog() { }
        public void TableFormatDialog() { }

        private static bool IsRtf(string fileName)
        {
            using (var r = new StreamReader(fileName)) { var buf = new char[5]; int n = r.Read(buf, 0, 5); return n == 5 && new string(buf) == "{\\rtf"; }
        }
    }
}
