/*
 * Catalog view sizes with explicit values. LargeItems is 0 and therefore the default; SmallItems
 * is 3.
 */
namespace Brivelin.CyGUI.Controls
{
    public enum CatalogViewType
    {
        SmallItems = 3,
        LargeItems = 0
    }
}
