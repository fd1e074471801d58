// stand-in: the resource strings of this part (the .resx is missing); each key returns its own name.
namespace Brivelin.CyMath.Collections
{
    internal static class Resources
    {
        public static string Arg_ArrayPlusOffTooSmall { get { return "Arg_ArrayPlusOffTooSmall"; } }
        public static string Arg_RankMultiDimNotSupported { get { return "Arg_RankMultiDimNotSupported"; } }
        public static string ArgumentOutOfRange_Index { get { return "ArgumentOutOfRange_Index"; } }
        public static string ArgumentOutOfRange_ListInsert { get { return "ArgumentOutOfRange_ListInsert"; } }
        public static string ArgumentOutOfRange_NeedNonNegNum { get { return "ArgumentOutOfRange_NeedNonNegNum"; } }
        public static string ArgumentOutOfRange_SmallCapacity { get { return "ArgumentOutOfRange_SmallCapacity"; } }
        public static string Argument_IndexOutOfArrayBounds { get { return "Argument_IndexOutOfArrayBounds"; } }
        public static string Argument_InvalidOffLen { get { return "Argument_InvalidOffLen"; } }
        public static string InvalidOperation_BadEnumOpNoUsable { get { return "InvalidOperation_BadEnumOpNoUsable"; } }
        public static string InvalidOperation_EnumFailedVersion { get { return "InvalidOperation_EnumFailedVersion"; } }
        public static string InvalidOperation_NotUnique { get { return "InvalidOperation_NotUnique"; } }
        public static string NotSupported_AlreadyExists { get { return "NotSupported_AlreadyExists"; } }
        public static string NotSupported_ReadOnlyCollection { get { return "NotSupported_ReadOnlyCollection"; } }
    }
}
