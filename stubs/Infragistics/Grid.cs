// Stand-in for Infragistics.Win.UltraWinGrid and UltraWinDataSource: the grid is a DataGridView bound to the data
// source's table; band columns give the shown columns' order and widths. Only the members the callers use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum TextFlowDirection { Horizontal, Vertical }

    public class TextOrientationInfo
    {
        public TextOrientationInfo(int degrees, TextFlowDirection flowDirection)
        {
            Degrees = degrees;
            FlowDirection = flowDirection;
        }
        public int Degrees { get; }
        public TextFlowDirection FlowDirection { get; }
    }
}

namespace Infragistics.Win.UltraWinDataSource
{
    public class UltraDataColumn
    {
        public UltraDataColumn(string key) { Key = key; }
        public string Key { get; }
        public Type DataType { get; set; } = typeof(string);
        public DefaultableBoolean ReadOnly { get; set; }
    }

    public class UltraDataColumnsCollection
    {
        private readonly UltraDataSource owner;
        internal UltraDataColumnsCollection(UltraDataSource owner) { this.owner = owner; }

        public void AddRange(object[] columns)
        {
            foreach (UltraDataColumn c in columns)
            {
                DataColumn column = owner.Table.Columns.Add(c.Key, c.DataType);
                column.ReadOnly = c.ReadOnly == DefaultableBoolean.True;
            }
        }
    }

    public class UltraDataBand
    {
        internal UltraDataBand(UltraDataSource owner) { Columns = new UltraDataColumnsCollection(owner); }
        public UltraDataColumnsCollection Columns { get; }
        public DefaultableBoolean AllowAdd { get; set; }
    }

    public class UltraDataRow
    {
        private readonly DataRow row;
        internal UltraDataRow(DataRow row) { this.row = row; }

        /// <summary>Sets the cell of the column at the index; read-only columns are written too, as the program fills them.</summary>
        public void SetCellValue(int column, object value)
        {
            DataColumn c = row.Table.Columns[column];
            bool readOnly = c.ReadOnly;
            c.ReadOnly = false;
            row[column] = value ?? DBNull.Value;
            c.ReadOnly = readOnly;
        }
    }

    public class UltraDataRowsCollection
    {
        private readonly UltraDataSource owner;
        internal UltraDataRowsCollection(UltraDataSource owner) { this.owner = owner; }

        public UltraDataRow Add()
        {
            DataRow row = owner.Table.NewRow();
            owner.Table.Rows.Add(row);
            return new UltraDataRow(row);
        }

        public int Count { get { return owner.Table.Rows.Count; } }
    }

    /// <summary>Rows and columns held in a DataTable; a grid binds to its view.</summary>
    public class UltraDataSource : Component, IListSource, ISupportInitialize
    {
        internal readonly DataTable Table = new DataTable("Band 0");

        public UltraDataSource() { Band = new UltraDataBand(this); Rows = new UltraDataRowsCollection(this); }
        public UltraDataSource(IContainer container) : this() { container?.Add(this); }

        public UltraDataBand Band { get; }
        public UltraDataRowsCollection Rows { get; }
        /// <summary>
        /// AllowDelete and ReadOnly are only stored here and never restrict the table, whereas in
        /// Infragistics they stop rows from being deleted and cells from being edited.
        /// </summary>
        public bool AllowDelete { get; set; } = true;
        public bool ReadOnly { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        bool IListSource.ContainsListCollection { get { return false; } }
        IList IListSource.GetList() { return ((IListSource)Table).GetList(); }
    }
}

namespace Infragistics.Win.UltraWinGrid
{
    public enum EmptyRowStyle { AlignWithDataRows, PrefixWithEmptyCell, ExtendFirstCell, HideRowSelector }
    public enum NewBandLoadStyle { Show, Hide }
    public enum NewColumnLoadStyle { Show, Hide }
    public enum FixedRowIndicator { Default, None, Button, Icon }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
    public enum ScrollStyle { Deferred, Immediate }
    public enum ViewStyle { SingleBand, MultiBand }

    public class ColumnHeader
    {
        /// <summary>
        /// This is only stored: the headers keep horizontal text in this stub, while Infragistics
        /// draws the header text at this orientation.
        /// </summary>
        public TextOrientationInfo TextOrientation { get; set; }
        public int VisiblePosition { get; set; }
    }

    public class UltraGridColumn
    {
        public UltraGridColumn(string key) { Key = key; }
        public string Key { get; }
        public ColumnHeader Header { get; } = new ColumnHeader();
        public Appearance MergedCellAppearance { get; set; }
        public int Width { get; set; }
    }

    public class ColumnsCollection : List<UltraGridColumn>
    {
        public void AddRange(object[] columns)
        {
            foreach (UltraGridColumn c in columns) Add(c);
        }
    }

    public class UltraGridBand
    {
        /// <summary>
        /// The parent band index is ignored here, so every band stays flat; in Infragistics it ties
        /// the band to its parent band in a hierarchy.
        /// </summary>
        public UltraGridBand(string key, int parentIndex) { Key = key; }
        public string Key { get; }
        public ColumnsCollection Columns { get; } = new ColumnsCollection();
        public int MaxRows { get; set; }
    }

    public class EmptyRowSettings
    {
        public EmptyRowStyle Style { get; set; }
    }

    public class UltraGridOverride
    {
        public FixedRowIndicator FixedRowIndicator { get; set; }
        public HeaderClickAction HeaderClickAction { get; set; }
        public DefaultableBoolean RowSelectors { get; set; }
    }

    public class UltraGridLayout
    {
        public List<UltraGridBand> BandsSerializer { get; } = new List<UltraGridBand>();
        public EmptyRowSettings EmptyRowSettings { get; } = new EmptyRowSettings();
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public NewBandLoadStyle NewBandLoadStyle { get; set; }
        public NewColumnLoadStyle NewColumnLoadStyle { get; set; }
        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public ViewStyle ViewStyle { get; set; }
    }

    /// <summary>A DataGridView: the first band's columns set order and widths; columns the band doesn't name are hidden
    /// when NewColumnLoadStyle is Hide; no row selectors when RowSelectors is False.</summary>
    public class UltraGrid : DataGridView, ISupportInitialize
    {
        public UltraGrid()
        {
            AllowUserToAddRows = false;
            DataBindingComplete += delegate { ApplyLayout(); };
        }

        public UltraGridLayout DisplayLayout { get; } = new UltraGridLayout();
        public bool UseAppStyling { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        private void ApplyLayout()
        {
            RowHeadersVisible = DisplayLayout.Override.RowSelectors != DefaultableBoolean.False;
            if (DisplayLayout.BandsSerializer.Count == 0) return;
            ColumnsCollection band = DisplayLayout.BandsSerializer[0].Columns;
            foreach (DataGridViewColumn column in Columns)
            {
                UltraGridColumn c = band.Find(x => x.Key == column.DataPropertyName);
                if (c == null)
                {
                    column.Visible = DisplayLayout.NewColumnLoadStyle != NewColumnLoadStyle.Hide;
                    continue;
                }
                column.DisplayIndex = Math.Min(c.Header.VisiblePosition, Columns.Count - 1);
                if (c.Width > 0) column.Width = c.Width;
            }
        }
    }
}
