/*
 * Declares the handler signature for list view change events, with ChangedEventArgs.
 */
namespace Brivelin.CyGUI.Controls.ControlListView
{
    public delegate void ChangedEventHandler(object source, ChangedEventArgs e);
}
