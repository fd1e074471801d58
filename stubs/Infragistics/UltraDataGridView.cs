// Stand-in for Infragistics.Win.UltraDataGridView: a DataGridView combo column offering its value list's
// items; only the members the callers use.
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraDataGridView
{
    /// <summary>
    /// A combo box column. While a cell is edited its drop-down offers the ValueList's items; closing it
    /// sets ValueList.SelectedIndex to the chosen item and raises AfterCloseUp (sender: the column).
    /// </summary>
    public class UltraComboEditorColumn : DataGridViewComboBoxColumn
    {
        private DataGridView grid;

        public UltraComboEditorColumn() { }
        public UltraComboEditorColumn(System.ComponentModel.IContainer container) { }

        public ValueList ValueList { get; set; } = new ValueList();
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public object DefaultNewRowValue { get; set; }
        public event EventHandler AfterCloseUp;

        protected override void OnDataGridViewChanged()
        {
            base.OnDataGridViewChanged();
            if (grid != null) grid.EditingControlShowing -= OnEditingControlShowing;
            grid = DataGridView;
            if (grid != null) grid.EditingControlShowing += OnEditingControlShowing;
        }

        private void OnEditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            ComboBox combo = e.Control as ComboBox;
            if (combo == null) return;
            combo.DropDownClosed -= OnDropDownClosed;
            if (grid.CurrentCell == null || grid.CurrentCell.OwningColumn != this) return;
            combo.Items.Clear();
            foreach (ValueListItem item in ValueList.ValueListItems) combo.Items.Add(item.DisplayText);
            combo.DropDownClosed += OnDropDownClosed;
        }

        private void OnDropDownClosed(object sender, EventArgs e)
        {
            ValueList.SelectedIndex = ((ComboBox)sender).SelectedIndex;
            AfterCloseUp?.Invoke(this, e);
        }
    }
}
