/*
 * Typed enumerator over ICyDialogFellowObject in the shape of IEnumerator: Current, MoveNext,
 * Reset.
 */
namespace Brivelin.CyGUI.Base
{
    public interface ICyDialogFellowObjectEnumerator
    {
        ICyDialogFellowObject Current { get; }
        bool MoveNext();
        void Reset();
    }
}
