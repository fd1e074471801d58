/*
 * Declares the handler signature for events that carry CyFinishDialogEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyFinishDialogEventHandler(object sender, CyFinishDialogEventArgs e);
}
