// stand-in: the terrain elements' resource keys (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class ResourceTable
    {
        internal static class Ids
        {
            public const string EditKindOfBody = "EditKindOfBody";
            public const string TerrainElementWater = "TerrainElementWater";
        }
    }
}
