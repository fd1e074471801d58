/*
 * Tells whether a catalog tree category is defined externally or included in the catalog.
 */
namespace Brivelin.CyGUI.Controls.CatalogTreeView
{
    public enum CatalogTreeNodeCategoryType
    {
        ExternalDefined,
        CatalogIncluded
    }
}
