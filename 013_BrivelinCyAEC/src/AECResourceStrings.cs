// stand-in: the bar editor's resource strings (tooltips, menu title, message) (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class AECResourceStrings
    {
        public const string BarEditorDlg_missingRect = "BarEditorDlg_missingRect";
        public const string CopyCurrentBarArrangementBtnTooltip = "CopyCurrentBarArrangementBtnTooltip";
        public const string DefBarArrangementBtnTooltip = "DefBarArrangementBtnTooltip";
        public const string DeleteBarArrangementBtnTooltip = "DeleteBarArrangementBtnTooltip";
        public const string DeleteSelectionBtnTooltip = "DeleteSelectionBtnTooltip";
        public const string LoadBarArrangementBtnTooltip = "LoadBarArrangementBtnTooltip";
        public const string SaveFileMenuItemTitile = "SaveFileMenuItemTitile";
    }
}
