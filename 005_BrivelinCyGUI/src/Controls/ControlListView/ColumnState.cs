/*
 * Column header states: none, pressed and hot.
 */
using Brivelin.CyGUI.Controls.ControlListView;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    public enum ColumnState
    {
        None,
        Pressed,
        Hot

    }
}
