/*
 * Declares the handler signature for events that carry CyInitDialogEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyInitDialogEventHandler(object sender, CyInitDialogEventArgs e);
}
