/*
 * Read-only collection contract over TextVariable, with a count, synchronization members, copying
 * into an array and a typed enumerator.
 */
namespace Brivelin.CyGUI.Drawing
{
    public interface ITextVariableCollection
    {
        int Count { get; }
        bool IsSynchronized { get; }
        void CopyTo(TextVariable[] array, int arrayIndex);
        object SyncRoot { get; }
        ITextVariableEnumerator GetEnumerator();
    }
}
