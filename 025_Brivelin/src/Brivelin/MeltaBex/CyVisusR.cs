// stand-in: the resource class of the part's string resources (not had); each text is its key.
namespace Brivelin.MeltaBex
{
	/// <summary>
	/// Each property returns its own name as a string literal, so no resource file is read and the
	/// text is never null or empty; it equals the key a caller asks for.
	/// </summary>
	internal static class CyVisusR
	{
		internal static string String_ArrayOutOfBound { get { return "String_ArrayOutOfBound"; } }
		internal static string String_BadCount { get { return "String_BadCount"; } }
		internal static string String_BadIndex { get { return "String_BadIndex"; } }
		internal static string String_Capacity_Small { get { return "String_Capacity_Small"; } }
		internal static string String_EnumFailedVersion { get { return "String_EnumFailedVersion"; } }
		internal static string String_Index_Big { get { return "String_Index_Big"; } }
		internal static string String_Index_Negative { get { return "String_Index_Negative"; } }
		internal static string String_InvalidAfterEnumOp { get { return "String_InvalidAfterEnumOp"; } }
		/// <summary>
		/// String_List_IsNot_Unique and String_List_IsUnique return different texts, so the two
		/// keys stay distinguishable even though each message reads as its key.
		/// </summary>
		internal static string String_List_IsNot_Unique { get { return "String_List_IsNot_Unique"; } }
		internal static string String_List_IsUnique { get { return "String_List_IsUnique"; } }
		internal static string String_MultiDimNotSup { get { return "String_MultiDimNotSup"; } }
		internal static string String_PositiveParam_WasNegative { get { return "String_PositiveParam_WasNegative"; } }
		internal static string String_ReadOnly { get { return "String_ReadOnly"; } }
	}
}
