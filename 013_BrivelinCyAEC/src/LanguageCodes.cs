// stand-in: the wall's resource keys and serialization names (the table is in no file); each member holds its own name.
namespace Brivelin.CyAEC
{
    internal static class LanguageCodes
    {
        public const string BaseWall_BottomMatID = "BaseWall_BottomMatID";
        public const string BaseWall_CenterLine = "BaseWall_CenterLine";
        public const string BaseWall_Direction = "BaseWall_Direction";
        public const string BaseWall_IntersectWithInserted = "BaseWall_IntersectWithInserted";
        public const string BaseWall_IntersectionWallBeginningGuid = "BaseWall_IntersectionWallBeginningGuid";
        public const string BaseWall_IntersectionWallEndGuid = "BaseWall_IntersectionWallEndGuid";
        public const string BaseWall_LateralMatID = "BaseWall_LateralMatID";
        public const string BaseWall_LayoutLocation = "BaseWall_LayoutLocation";
        public const string BaseWall_LowerLevel = "BaseWall_LowerLevel";
        public const string BaseWall_SegmentedInnerMatIDs = "BaseWall_SegmentedInnerMatIDs";
        public const string BaseWall_TopMatID = "BaseWall_TopMatID";
        public const string BaseWall_UpperLevel = "BaseWall_UpperLevel";
        public const string CreateSectionForWall = "CreateSectionForWall";
        public const string Wall = "Wall";
    }
}
