/*
 * Node kinds in the catalog tree: producer, category, product, information and presentation.
 */
namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    public enum CatalogTreeNodeType
    {
        Producer,
        Category,
        Product,
        Information,
        Presentation
    }
}
