/*
 * Typed enumerator over CyDialogData in the shape of IEnumerator: Current, MoveNext, Reset.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogDataEnumerator
    {
        CyDialogData Current { get; }
        bool MoveNext();
        void Reset();
    }
}
