/*
 * Declares the handler signature for events that carry CyUpdateDialogEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyUpdateDialogEventHandler(object sender, CyUpdateDialogEventArgs e);
}
