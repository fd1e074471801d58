/*
 * Which grid lines are drawn: both, vertical only or horizontal only.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum CLVGridLine
    {
        Both,
        Vertical,
        Horizontal
    }
}
