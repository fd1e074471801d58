/*
 * Grid mode choice between Normal and OnExists.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum CLVGridType
    {
        Normal,
        OnExists
    }
}
