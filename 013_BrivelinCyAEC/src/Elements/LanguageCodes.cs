// stand-in: the wall's name table of another version. The serialization keys are the keys
// BaseWall's deserialization constructor reads; the texts hold their own name.
namespace Brivelin.CyAEC.Elements
{
    /// <summary>
    /// stand-in: the wall's serialization keys (as BaseWall's deserialization constructor reads
    /// them) and texts (each its own name); the table is in no file.
    /// </summary>
    internal static class LanguageCodes
    {
        public const string BaseWall_IntersectWithInserted = "intersectWithInserted";
        public const string BaseWall_LayoutLocation = "layoutLocation";
        public const string BaseWall_LowerLevel = "lowerLevel";
        public const string BaseWall_UpperLevel = "upperLevel";
        public const string BaseWall_CenterLine = "centerLine";
        public const string BaseWall_Direction = "direction";
        public const string BaseWall_TopMatID = "topMatID";
        public const string BaseWall_BottomMatID = "bottomMatID";
        public const string BaseWall_LateralMatID = "lateralMatID";
        public const string BaseWall_SegmentedInnerMatIDs = "innerMatIDs";
        public const string BaseWall_IntersectionWallBeginningGuid = "fixedIntersectedWallBeginningGuid";
        public const string BaseWall_IntersectionWallEndGuid = "fixedIntersectedWallEndGuid";
        public const string Wall = "Wall";
        public const string CreateSectionForWall = "CreateSectionForWall";
    }
}
