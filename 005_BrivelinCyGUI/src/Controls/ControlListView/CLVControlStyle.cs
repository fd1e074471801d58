/*
 * Drawing styles for the control list view: normal, super flat and XP.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum CLVControlStyle
    {
        Normal,
        SuperFlat,
        XP
    }
}
