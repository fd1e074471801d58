/*
 * Supplies the message keys that the collection code uses when it throws, and turns a key into an
 * exception's message text. A thrown message therefore reads as the key itself.
 */
namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// stand-in: the resource table of the collections' exception messages; gives each message's
	/// name back as its text.
	/// </summary>
	internal static class SR
	{
		/// <summary>
		/// Each constant's value is spelled exactly like its identifier, so renaming a field
		/// without its string makes the two differ.
		/// </summary>
		internal const string Arg_RankMultiDimNotSupported = "Arg_RankMultiDimNotSupported";
		internal const string ArgumentNull_Array = "ArgumentNull_Array";
		internal const string ArgumentNull_Collection = "ArgumentNull_Collection";
		internal const string ArgumentNull_Key = "ArgumentNull_Key";
		internal const string ArgumentOutOfRange_ArrayListInsert = "ArgumentOutOfRange_ArrayListInsert";
		internal const string ArgumentOutOfRange_Generic = "ArgumentOutOfRange_Generic";
		internal const string ArgumentOutOfRange_Index = "ArgumentOutOfRange_Index";
		internal const string ArgumentOutOfRange_NeedNonNegNum = "ArgumentOutOfRange_NeedNonNegNum";
		internal const string ArgumentOutOfRange_SmallCapacity = "ArgumentOutOfRange_SmallCapacity";
		internal const string InvalidOperation_EnumFailedVersion = "InvalidOperation_EnumFailedVersion";
		internal const string InvalidOperation_EnumOpCantHappen = "InvalidOperation_EnumOpCantHappen";
		internal const string NotSupported_ReadOnly = "NotSupported_ReadOnly";

		/// <summary>
		/// Does no lookup: any argument, including null or an unknown key, comes back unchanged, so
		/// GetString(SR.NotSupported_ReadOnly) yields "NotSupported_ReadOnly".
		/// </summary>
		internal static string GetString(string name)
		{
			return name;
		}
	}
}
