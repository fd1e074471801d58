// stand-in: the wall's resource keys and serialization names (the table is in no file). The
// serialization names are the keys BaseWall's deserialization constructor reads (so a saved wall
// loads again); the resource keys hold their own name.
namespace Brivelin.CyAEC
{
    internal static class LanguageCodes
    {
        public const string BaseWall_BottomMatID = "bottomMatID";
        public const string BaseWall_CenterLine = "centerLine";
        public const string BaseWall_Direction = "direction";
        public const string BaseWall_IntersectWithInserted = "intersectWithInserted";
        public const string BaseWall_IntersectionWallBeginningGuid = "fixedIntersectedWallBeginningGuid";
        public const string BaseWall_IntersectionWallEndGuid = "fixedIntersectedWallEndGuid";
        public const string BaseWall_LateralMatID = "lateralMatID";
        public const string BaseWall_LayoutLocation = "layoutLocation";
        public const string BaseWall_LowerLevel = "lowerLevel";
        public const string BaseWall_SegmentedInnerMatIDs = "innerMatIDs";
        public const string BaseWall_TopMatID = "topMatID";
        public const string BaseWall_UpperLevel = "upperLevel";
        public const string CreateSectionForWall = "CreateSectionForWall";
        public const string Wall = "Wall";
    }
}
