/*
 * Typed list over CyDialogData in the shape of the non-generic IList. Add returns an int, and
 * there are index-based insert and removal and value lookup, on top of the collection members.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogDataList : ICyDialogDataCollection
    {
        bool IsFixedSize { get; }
        bool IsReadOnly { get; }
        CyDialogData this[int index] { get; set; }
        int Add(CyDialogData value);
        void Clear();
        bool Contains(CyDialogData value);
        int IndexOf(CyDialogData value);
        void Insert(int index, CyDialogData value);
        void Remove(CyDialogData value);
        void RemoveAt(int index);
    }
}
