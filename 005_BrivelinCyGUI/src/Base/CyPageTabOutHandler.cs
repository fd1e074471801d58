/*
 * Declares the handler signature for page tab-out events, with CyPageTabOutEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyPageTabOutHandler(object sender, CyPageTabOutEventArgs e);
}
