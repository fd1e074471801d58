/*
 * Three small internal enums: an off/on toggle, before/inside/after placement of an item, and the
 * current scroll direction.
 */
namespace Brivelin.CyGUI
{
    internal enum ToggleState
    {
        Off,
        On
    }

    internal enum ItemPosition
    {
        Before,
        Inside,
        After
    }

    internal enum ScrollState
    {
        None,
        Vertical,
        Horizontal
    }
}
