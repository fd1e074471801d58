/*
 * Typed list over ICyDialogFellowObject in the shape of the non-generic IList. Add returns an int,
 * and there are indexer access, insertion, removal by value or index, Contains and IndexOf. It
 * extends the read-only collection contract.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogFellowObjectList : ICyDialogFellowObjectCollection
    {
        bool IsFixedSize { get; }
        bool IsReadOnly { get; }
        ICyDialogFellowObject this[int index] { get; set; }
        int Add(ICyDialogFellowObject value);
        void Clear();
        bool Contains(ICyDialogFellowObject value);
        int IndexOf(ICyDialogFellowObject value);
        void Insert(int index, ICyDialogFellowObject value);
        void Remove(ICyDialogFellowObject value);
        void RemoveAt(int index);
    }
}
