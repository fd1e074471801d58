/*
 * Names image positions 0 to 4, from Category through Product, in declaration order.
 */
namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
	public enum ImageListIndex
    {
        Category,
        Company,
        Internet,
        Information,
        Product
    }
}
