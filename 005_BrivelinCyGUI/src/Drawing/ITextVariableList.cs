/*
 * Typed list over TextVariable in the shape of the non-generic IList. Add returns an int, and
 * there are indexer access, insertion, removal by value or index, Contains and IndexOf, on top of
 * the collection contract.
 */
namespace Brivelin.CyGUI.Drawing
{
    public interface ITextVariableList : ITextVariableCollection
    {
        bool IsFixedSize { get; }
        bool IsReadOnly { get; }
        TextVariable this[int index] { get; set; }
        int Add(TextVariable value);
        void Clear();
        bool Contains(TextVariable value);
        int IndexOf(TextVariable value);
        void Insert(int index, TextVariable value);
        void Remove(TextVariable value);
        void RemoveAt(int index);
    }
}
