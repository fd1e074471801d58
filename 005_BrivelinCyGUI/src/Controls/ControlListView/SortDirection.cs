/*
 * Sort order: ascending (0) or descending (1).
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum SortDirection
    {
        Ascending,
        Descending
    }
}
