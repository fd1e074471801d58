// stand-in: the room class selector's resource strings (no resx in the sources); each member holds its own name.
namespace Brivelin.CyAEC.Model
{
    internal static class Resource
    {
        public const string RoomClassGroupNameDesc = "RoomClassGroupNameDesc";
        public const string RoomClassGroupTypeDescription = "RoomClassGroupTypeDescription";
    }
}
