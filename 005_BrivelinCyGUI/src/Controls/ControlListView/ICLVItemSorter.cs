/*
 * Internal sorter contract: case-sensitive and numeric options, a sort column and a direction,
 * then Sort applied to a CLVItemCollection.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    internal interface ICLVItemSorter
    {
        bool CaseSensitive { get; set; }
        bool NumericSort { get; set; }
        int SortColumn { get; set; }
        SortDirection SortDirection { get; set; }
        void Sort(CLVItemCollection items);
    }
}
