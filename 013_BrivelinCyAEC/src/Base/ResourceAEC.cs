// stand-in: the AEC elements' messages (in no file); each member holds its own name.
namespace Brivelin.CyAEC.Base
{
    internal static class ResourceAEC
    {
        public const string strSolidsList = "strSolidsList";
    }
}
