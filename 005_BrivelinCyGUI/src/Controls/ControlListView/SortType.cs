/*
 * Sorting algorithm choice, with None first and therefore the default value.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum SortType
    {
        None,
        InsertionSort,
        MergeSort,
        QuickSort
    }
}
