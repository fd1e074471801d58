/*
 * Declares the handler signature for list bar item events, with CyListBarItemEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyListBarItemEventHandler(object sender, CyListBarItemEventArgs e);
}
