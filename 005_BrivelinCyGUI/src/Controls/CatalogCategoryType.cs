/*
 * Kinds of catalog content, from objects, textures and materials through to scripts, 3D graphics
 * and 2D symbols. Values follow declaration order from 0.
 */
namespace Brivelin.CyGUI.Controls
{
    public enum CatalogCategoryType
    {
        Objects,
        Textures,
        Materials,
        Projects,
        Backgrounds,
        NormalMaps,
        Graphics2D,
        Patterns,
        AECElements,
        Scripts,
        Graphics3D,
        Symbols2D
    }
}
