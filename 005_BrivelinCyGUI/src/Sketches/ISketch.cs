/*
 * Read-only sketch access: an item count and lookup of an item by index.
 */
namespace Brivelin.CyGUI.Sketches
{
    public interface ISketch
    {
        int ItemCount { get; }
        SketchItem GetItem(int index);
    }
}
