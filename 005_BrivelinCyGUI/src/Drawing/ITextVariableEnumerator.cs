/*
 * Typed enumerator over TextVariable in the shape of IEnumerator: Current, MoveNext, Reset.
 */
namespace Brivelin.CyGUI.Drawing
{
    public interface ITextVariableEnumerator
    {
        TextVariable Current { get; }
        bool MoveNext();
        void Reset();
    }
}
