/*
 * Declares the handler signature for list bar item click events, with CyListBarItemClickEventArgs.
 */
namespace Brivelin.CyGUI.Base
{
    public delegate void CyListBarItemClickEventHandler(object sender, CyListBarItemClickEventArgs e);
}
