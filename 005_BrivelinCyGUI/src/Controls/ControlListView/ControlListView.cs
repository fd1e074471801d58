using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// A details list whose cells hold text, a check box or an embedded control. A header row
    /// names the columns; below it each item is one row of ItemHeight pixels, and the control of
    /// a cell is placed over the cell. Clicking a check box cell toggles its sub item.
    /// </summary>
    [ToolboxItem(true)]
    public class ControlListView : Panel
    {
        private const int CheckBoxSize = 13;
        private const int ResizeMargin = 3;

        private CLVItemCollection items;
        private CLVColumnCollection columns;
        private bool allowColumnResize = true;
        private int itemHeight = 18;
        private SortType sortType = SortType.None;
        private CLVItem selectedItem;
        private CLVColumn resizingColumn;
        private int resizeStartX;
        private int resizeStartWidth;
        private ListState listState = ListState.None;

        public ControlListView()
        {
            items = new CLVItemCollection(this);
            columns = new CLVColumnCollection(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            AutoScroll = true;
        }

        #region Properties

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CLVItemCollection Items
        {
            get { return items; }
        }

        [Editor(typeof(Brivelin.CyGUI.Controls.Design.CLVColumnCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public CLVColumnCollection Columns
        {
            get { return columns; }
        }

        [DefaultValue(true)]
        public bool AllowColumnResize
        {
            get { return allowColumnResize; }
            set { allowColumnResize = value; }
        }

        [DefaultValue(18)]
        public int ItemHeight
        {
            get { return itemHeight; }
            set
            {
                itemHeight = Math.Max(1, value);
                LayoutRows();
            }
        }

        [DefaultValue(SortType.None)]
        public SortType SortType
        {
            get { return sortType; }
            set { sortType = value; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CLVItem SelectedItem
        {
            get { return selectedItem; }
        }

        private int HeaderHeight
        {
            get { return Font.Height + 6; }
        }

        #endregion

        #region Layout

        /// <summary>
        /// Left edge and width of a column in client coordinates.
        /// </summary>
        private Rectangle ColumnBounds(int column)
        {
            int x = AutoScrollPosition.X;
            for (int i = 0; i < column; i++)
            {
                x += columns[i].Width;
            }
            return new Rectangle(x, AutoScrollPosition.Y, columns[column].Width, HeaderHeight);
        }

        private Rectangle CellBounds(int row, int column)
        {
            Rectangle c = ColumnBounds(column);
            return new Rectangle(c.X, AutoScrollPosition.Y + HeaderHeight + row * itemHeight, c.Width, itemHeight);
        }

        internal void ReplaceEmbeddedControl(Control oldControl, Control newControl)
        {
            if (oldControl != null && Controls.Contains(oldControl))
            {
                Controls.Remove(oldControl);
            }
            if (newControl != null && !Controls.Contains(newControl))
            {
                Controls.Add(newControl);
            }
        }

        /// <summary>
        /// Puts every embedded control over its cell and sets the scroll size to the rows.
        /// </summary>
        private void LayoutRows()
        {
            int totalWidth = 0;
            foreach (CLVColumn column in columns)
            {
                totalWidth += column.Width;
            }
            AutoScrollMinSize = new Size(totalWidth, HeaderHeight + items.Count * itemHeight);

            for (int row = 0; row < items.Count; row++)
            {
                CLVItem item = items[row];
                for (int col = 0; col < item.SubItems.Count; col++)
                {
                    Control control = item.SubItems[col].Control;
                    if (control == null)
                    {
                        continue;
                    }
                    if (col >= columns.Count)
                    {
                        control.Visible = false;
                        continue;
                    }
                    Rectangle cell = CellBounds(row, col);
                    control.Bounds = new Rectangle(cell.X + 1, cell.Y + 1, Math.Max(0, cell.Width - 2), Math.Max(0, cell.Height - 1));
                    control.Visible = cell.Bottom > HeaderHeight;
                }
            }
        }

        internal void OnChanged(ChangedEventArgs e)
        {
            if (e.ChangedType != ChangedType.SubItemChanged)
            {
                LayoutRows();
            }
            Invalidate();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            LayoutRows();
        }

        protected override void OnScroll(ScrollEventArgs se)
        {
            base.OnScroll(se);
            LayoutRows();
            Invalidate();
        }

        #endregion

        #region Painting

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            using (SolidBrush back = new SolidBrush(BackColor))
            {
                g.FillRectangle(back, ClientRectangle);
            }

            for (int row = 0; row < items.Count; row++)
            {
                CLVItem item = items[row];
                for (int col = 0; col < columns.Count; col++)
                {
                    Rectangle cell = CellBounds(row, col);
                    if (item == selectedItem)
                    {
                        g.FillRectangle(SystemBrushes.Highlight, cell);
                    }
                    using (Pen grid = new Pen(SystemColors.ControlLight))
                    {
                        g.DrawRectangle(grid, cell.X, cell.Y, cell.Width - 1, cell.Height - 1);
                    }
                    if (col >= item.SubItems.Count)
                    {
                        continue;
                    }
                    CLVSubItem subItem = item.SubItems[col];
                    if (subItem.Control != null)
                    {
                        continue;
                    }
                    Rectangle textBounds = cell;
                    if (columns[col].CheckBoxes)
                    {
                        Rectangle box = CheckBoxBounds(cell);
                        ControlPaint.DrawCheckBox(g, box, subItem.Checked ? ButtonState.Checked : ButtonState.Normal);
                        textBounds = new Rectangle(box.Right + 3, cell.Y, Math.Max(0, cell.Right - box.Right - 3), cell.Height);
                    }
                    TextRenderer.DrawText(g, subItem.Text, Font, textBounds,
                        item == selectedItem ? SystemColors.HighlightText : ForeColor,
                        TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine);
                }
            }

            // The header is painted last so it stays over rows scrolled beneath it.
            for (int col = 0; col < columns.Count; col++)
            {
                Rectangle header = ColumnBounds(col);
                header.Y = 0;
                ButtonRenderer.DrawButton(g, header, System.Windows.Forms.VisualStyles.PushButtonState.Normal);
                TextRenderer.DrawText(g, columns[col].Text, Font, new Rectangle(header.X + 3, 0, Math.Max(0, header.Width - 6), header.Height),
                    ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine);
            }
            base.OnPaint(e);
        }

        private static Rectangle CheckBoxBounds(Rectangle cell)
        {
            return new Rectangle(cell.X + 3, cell.Y + (cell.Height - CheckBoxSize) / 2, CheckBoxSize, CheckBoxSize);
        }

        #endregion

        #region Mouse

        private int ColumnEdgeAt(int x)
        {
            for (int col = 0; col < columns.Count; col++)
            {
                Rectangle c = ColumnBounds(col);
                if (Math.Abs(x - c.Right) <= ResizeMargin)
                {
                    return col;
                }
            }
            return -1;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left)
            {
                return;
            }
            if (e.Y < HeaderHeight)
            {
                int edge = allowColumnResize ? ColumnEdgeAt(e.X) : -1;
                if (edge >= 0)
                {
                    resizingColumn = columns[edge];
                    resizeStartX = e.X;
                    resizeStartWidth = resizingColumn.Width;
                    listState = ListState.ColumnResizing;
                }
                return;
            }

            int row = (e.Y - AutoScrollPosition.Y - HeaderHeight) / itemHeight;
            CLVItem item = items[row];
            if (item == null)
            {
                return;
            }
            if (item != selectedItem)
            {
                selectedItem = item;
                Invalidate();
            }
            for (int col = 0; col < columns.Count && col < item.SubItems.Count; col++)
            {
                Rectangle cell = CellBounds(row, col);
                if (columns[col].CheckBoxes && cell.Contains(e.Location) && CheckBoxBounds(cell).Contains(e.Location))
                {
                    item.SubItems[col].Checked = !item.SubItems[col].Checked;
                }
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (listState == ListState.ColumnResizing && resizingColumn != null)
            {
                resizingColumn.Width = Math.Max(ResizeMargin * 2, resizeStartWidth + e.X - resizeStartX);
                return;
            }
            Cursor = (allowColumnResize && e.Y < HeaderHeight && ColumnEdgeAt(e.X) >= 0) ? Cursors.VSplit : Cursors.Default;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            listState = ListState.None;
            resizingColumn = null;
        }

        #endregion
    }
}
