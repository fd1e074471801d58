// stand-in: the resource strings of this part (the .resx is missing); each key returns its own name.
namespace Brivelin.CyMath.Geo2D
{
    /// <summary>
    /// Each property returns a string equal to its own name, so any caller that shows or formats
    /// one of these values gets the key text itself, such as "RadiusMemberName", rather than a
    /// translated message.
    /// </summary>
    internal static class Resources
    {
        public static string AngleMemberName { get { return "AngleMemberName"; } }
        public static string CircleMemberName { get { return "CircleMemberName"; } }
        public static string EllipseMemberName { get { return "EllipseMemberName"; } }
        public static string HeightMemberName { get { return "HeightMemberName"; } }
        public static string LengthMemberName { get { return "LengthMemberName"; } }
        public static string Object { get { return "Object"; } }
        public static string PolygonMemberName { get { return "PolygonMemberName"; } }
        public static string QuadrangleMemberName { get { return "QuadrangleMemberName"; } }
        public static string RadiusMemberName { get { return "RadiusMemberName"; } }
        public static string RadiusXMemberName { get { return "RadiusXMemberName"; } }
        public static string RadiusYMemberName { get { return "RadiusYMemberName"; } }
        /// <summary>
        /// The two message keys behave like the member-name keys: they yield their own identifiers,
        /// so code that compares or displays them sees exactly these strings.
        /// </summary>
        public static string S_NoNegativeDistance { get { return "S_NoNegativeDistance"; } }
        public static string S_NoValidSize { get { return "S_NoValidSize"; } }
        public static string SegmentCountMemberName { get { return "SegmentCountMemberName"; } }
        public static string StartAngleMemberName { get { return "StartAngleMemberName"; } }
        public static string SweepAngleMemberName { get { return "SweepAngleMemberName"; } }
        public static string WidthMemberName { get { return "WidthMemberName"; } }
    }
}
