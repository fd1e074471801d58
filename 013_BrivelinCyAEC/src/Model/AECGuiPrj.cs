// stand-in: the project model's resource strings (no resx in the sources); each member holds its own name.
namespace Brivelin.CyAEC.Model
{
    internal static class AECGuiPrj
    {
        public const string strLevelWithoutStory = "strLevelWithoutStory";
        public const string strOccuredWithObjectGuid = "strOccuredWithObjectGuid";
        public const string strStoryNotKnown = "strStoryNotKnown";
        public const string strRoomIsNoClosedShape = "strRoomIsNoClosedShape";
    }
}
