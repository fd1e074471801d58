// Stand-in for DevComponents.DotNetBar.SuperGrid: a grid of rows of cell values, shown with a Windows Forms data grid view.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace DevComponents.DotNetBar.SuperGrid.Style
{
    public enum Alignment { NotSet, TopLeft, TopCenter, TopRight, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, BottomRight }
}

namespace DevComponents.DotNetBar.SuperGrid
{
    public enum SortLevel { None, Root, Expanded, All }

    public class GridDoubleInputEditControl : TextBox { }
    public class GridIntegerInputEditControl : TextBox { }

    public class GridCell
    {
        public GridCell(object value) { Value = value; }
        public object Value { get; set; }
    }

    public class GridRow
    {
        public GridRow(params object[] values) { foreach (var v in values) Cells.Add(new GridCell(v)); }
        public List<GridCell> Cells { get; } = new List<GridCell>();
    }

    public class GridColumn
    {
        public string Name { get; set; }
        public string HeaderText { get; set; }
        public int Width { get; set; } = 100;
        public Type EditorType { get; set; }
        public CellVisualStyles CellStyles { get; } = new CellVisualStyles();
    }

    public class CellVisualStyle { public Style.Alignment ImageAlignment { get; set; } }
    public class CellVisualStyles { public CellVisualStyle Default { get; } = new CellVisualStyle(); }
    public class GridColumnHeader { public int RowHeight { get; set; } }
    public class FilterColors { public System.Drawing.Color SysFunction { get; set; } }

    public class GridPanel
    {
        public bool UseAlternateRowStyle { get; set; }
        public SortLevel SortLevel { get; set; }
        public int RowHeaderWidth { get; set; }
        public bool MultiSelect { get; set; }
        public GridColumnHeader ColumnHeader { get; } = new GridColumnHeader();
        public List<GridColumn> Columns { get; } = new List<GridColumn>();
        public List<GridRow> Rows { get; } = new List<GridRow>();
    }

    public class SuperGridControl : DataGridView
    {
        /// <summary>
        /// Columns and rows put in PrimaryGrid are never passed to the data grid view, so nothing
        /// added there is shown. SuperGrid displays them.
        /// </summary>
        public GridPanel PrimaryGrid { get; } = new GridPanel();
        public string LicenseKey { get; set; }
        public FilterColors FilterExprColors { get; } = new FilterColors();
    }
}
