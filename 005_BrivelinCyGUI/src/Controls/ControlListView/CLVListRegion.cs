/*
 * The list regions a point can fall in: header, client or nonclient.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum CLVListRegion
    {
        header,
        client,
        nonclient
    }
}
