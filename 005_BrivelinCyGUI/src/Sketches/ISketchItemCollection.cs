/*
 * Read-only collection contract over SketchItem, with a count, synchronization members, copying
 * into an array and a typed enumerator.
 */
namespace Brivelin.CyGUI.Sketches
{
    public interface ISketchItemCollection
    {
        int Count { get; }
        bool IsSynchronized { get; }
        void CopyTo(SketchItem[] array, int arrayIndex);
        object SyncRoot { get; }
        ISketchItemEnumerator GetEnumerator();
    }
}
