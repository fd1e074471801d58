/*
 * Declares the handler signature for scroll events that carry CyScrollEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyScrollEventHandler(object sender, CyScrollEventArgs e);
}
