/*
 * What the list is doing right now: nothing, selecting, selecting a column or resizing a column.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum ListState
    {
        None,
        Selecting,
        ColumnSelect,
        ColumnResizing
    }
}
