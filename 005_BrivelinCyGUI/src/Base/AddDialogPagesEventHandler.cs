/*
 * Declares the handler signature for events that carry AddDialogPagesEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void AddDialogPagesEventHandler(object sender, AddDialogPagesEventArgs e);
}
