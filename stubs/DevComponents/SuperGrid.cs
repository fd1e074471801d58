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
    }

    public class GridPanel
    {
        public List<GridColumn> Columns { get; } = new List<GridColumn>();
        public List<GridRow> Rows { get; } = new List<GridRow>();
    }

    public class SuperGridControl : DataGridView
    {
        public GridPanel PrimaryGrid { get; } = new GridPanel();
    }
}
