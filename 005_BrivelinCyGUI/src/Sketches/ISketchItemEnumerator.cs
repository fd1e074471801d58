/*
 * Typed enumerator over SketchItem in the shape of IEnumerator: Current, MoveNext, Reset.
 */
namespace Brivelin.CyGUI.Sketches
{
    public interface ISketchItemEnumerator
    {
        SketchItem Current { get; }
        bool MoveNext();
        void Reset();
    }
}
