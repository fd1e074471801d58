/*
 * Declares the handler signature for catalog tree events, with CatalogTreeViewEventArgs.
 */
namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    public delegate void TreeNodeEventHandler(object sender, CatalogTreeViewEventArgs e);
}
