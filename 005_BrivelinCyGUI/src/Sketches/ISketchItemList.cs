/*
 * Typed list over SketchItem in the shape of the non-generic IList. Add returns an int, and there
 * are indexer access, insertion, removal by value or index, Contains and IndexOf.
 */
namespace Brivelin.CyGUI.Sketches
{
    public interface ISketchItemList : ISketchItemCollection
    {
        bool IsFixedSize { get; }
        bool IsReadOnly { get; }
        SketchItem this[int index] { get; set; }
        int Add(SketchItem value);
        void Clear();
        bool Contains(SketchItem value);
        int IndexOf(SketchItem value);
        void Insert(int index, SketchItem value);
        void Remove(SketchItem value);
        void RemoveAt(int index);
    }
}
