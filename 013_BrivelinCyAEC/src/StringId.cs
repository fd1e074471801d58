// stand-in: the terrain's resource keys (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class StringId
    {
        public const string Site = "Site";
        public const string Terrain = "Terrain";
    }
}
