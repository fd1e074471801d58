// stand-in: the resource strings of this part (the .resx is missing); each key returns its own name.
namespace Brivelin.CyMath.Properties
{
    internal static class Resources
    {
        public static string ERROR_TRISTRIP_POINT_COUNT { get { return "ERROR_TRISTRIP_POINT_COUNT"; } }
    }
}
