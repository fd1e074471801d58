/*
 * Read-only collection contract over ICyDialogFellowObject, with a count, synchronization members,
 * copying into an array and a typed enumerator.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogFellowObjectCollection
    {
        int Count { get; }
        bool IsSynchronized { get; }
        void CopyTo(ICyDialogFellowObject[] array, int arrayIndex);
        object SyncRoot { get; }
        ICyDialogFellowObjectEnumerator GetEnumerator();
    }
}
