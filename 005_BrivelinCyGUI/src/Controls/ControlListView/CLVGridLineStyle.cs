/*
 * Line pattern for grid lines: none, dashed or solid.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum CLVGridLineStyle
    {
        None,
        Dashed,
        Solid
    }
}
