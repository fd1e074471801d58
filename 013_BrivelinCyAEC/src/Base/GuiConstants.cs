// stand-in: the AEC GUI's resource names (in no file); each member holds its own name.
namespace Brivelin.CyAEC.Base
{
    internal static class GuiConstants
    {
        public const string RoomIcon = "RoomIcon";
    }
}
