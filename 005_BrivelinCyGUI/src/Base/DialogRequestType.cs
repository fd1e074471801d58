/*
 * Names the two dialog requests: inserting or removing a dialog page.
 */
namespace Brivelin.CyGUI.Base
{
    public enum DialogRequestType
    {
        InsertDialogPage,
        RemoveDialogPage
    }
}
