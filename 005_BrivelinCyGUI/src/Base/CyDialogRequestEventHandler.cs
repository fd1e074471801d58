/*
 * Declares the handler signature for events that carry CyDialogRequestEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyDialogRequestEventHandler(object sender, CyDialogRequestEventArgs e);
}
