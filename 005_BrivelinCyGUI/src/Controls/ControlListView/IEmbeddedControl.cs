/*
 * Contract for a control hosted in a list cell. CLVLoad receives the item, subitem and list and
 * reports a bool, CLVReturnText yields text, and CLVUnload is its counterpart.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public interface IEmbeddedControl
    {
        CLVItem Item { get; set; }
        CLVSubItem SubItem { get; set; }
        ControlListView ListControl { get; set; }
        string CLVReturnText();
        bool CLVLoad(CLVItem item, CLVSubItem subItem, ControlListView listControl);
        void CLVUnload();
    }
}
