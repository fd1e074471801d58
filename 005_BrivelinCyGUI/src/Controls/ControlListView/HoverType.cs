/*
 * Marks whether a hover is starting or ending.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum HoverType
    {   
        HoverStart,
        HoverEnd 
    }
}
