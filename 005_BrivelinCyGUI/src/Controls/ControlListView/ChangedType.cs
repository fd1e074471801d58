/*
 * Kinds of change in the list view, from a general invalidate to subitem, item, column, focus,
 * selection and column state changes. Single items and whole collections have separate members.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum ChangedType
    {
        GeneralInvalidate,
        SubItemChanged,
        SubItemCollectionChanged,
        ItemChanged,
        ItemCollectionChanged,
        ColumnChanged,
        ColumnCollectionChanged,
        FocusedChanged,
        SelectionChanged,
        ColumnStateChanged
    }
}
