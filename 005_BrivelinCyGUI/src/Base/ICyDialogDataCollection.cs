/*
 * Read-only collection contract over CyDialogData, with a count, synchronization members, copying
 * into an array and a typed enumerator.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogDataCollection
    {
        int Count { get; }
        bool IsSynchronized { get; }
        void CopyTo(CyDialogData[] array, int arrayIndex);
        object SyncRoot { get; }
        ICyDialogDataEnumerator GetEnumerator();
    }
}
