/*
 * Declares the handler signature for events that carry CatalogItemEventArgs.
 */
namespace Brivelin.CyGUI.Controls
{
    public delegate void CatalogItemEventHandler(object sender, CatalogItemEventArgs e);
}
