// stand-in: the resource strings Brivelin.CyAEC.Collections reads (no resx in the sources); each member holds its own name.
namespace Brivelin.CyAEC.Collections
{
	/// <summary>
	/// Each getter returns a fixed literal built into this assembly, so every read gives the same
	/// text in any culture, and no resource lookup can fail or return null.
	/// </summary>
	internal static class Resources
	{
		internal static string ArgName_array { get { return "ArgName_array"; } }
		internal static string ArgName_arrayIndex { get { return "ArgName_arrayIndex"; } }
		internal static string ArgName_capacity { get { return "ArgName_capacity"; } }
		internal static string ArgName_collection { get { return "ArgName_collection"; } }
		internal static string ArgName_count { get { return "ArgName_count"; } }
		internal static string ArgName_index { get { return "ArgName_index"; } }
		internal static string ArgName_value { get { return "ArgName_value"; } }
		internal static string ArgSizeNotFitArray { get { return "ArgSizeNotFitArray"; } }
		internal static string ArgValueMustBeLessThanCount { get { return "ArgValueMustBeLessThanCount"; } }
		internal static string ArgValueMustBeNonNegative { get { return "ArgValueMustBeNonNegative"; } }
		internal static string CommonErr_ElementsNotUnique { get { return "CommonErr_ElementsNotUnique"; } }
		internal static string CommonErr_ReadOnlyCollectionModification { get { return "CommonErr_ReadOnlyCollectionModification"; } }
		/// <summary>
		/// Neither this format entry nor the next holds a {0} placeholder, so string.Format given
		/// either one returns the text unchanged and ignores any arguments passed to it.
		/// </summary>
		internal static string Fmt_InsertOutOfRange { get { return "Fmt_InsertOutOfRange"; } }
		internal static string Fmt_RankMultiDimNotSupported { get { return "Fmt_RankMultiDimNotSupported"; } }
		internal static string OpNotAllowedWhenCollectionChangedDuringEnumeration { get { return "OpNotAllowedWhenCollectionChangedDuringEnumeration"; } }
		internal static string OpNotAllowedWhenPositionedBeforeOrAfterCollection { get { return "OpNotAllowedWhenPositionedBeforeOrAfterCollection"; } }
		internal static string OpNotAllowedWithUniqueKeys { get { return "OpNotAllowedWithUniqueKeys"; } }
		/// <summary>
		/// The literal repeats the member's spelling exactly, so any message built from it shows
		/// this same key text.
		/// </summary>
		internal static string ParamrOutOfArrayBound { get { return "ParamrOutOfArrayBound"; } }
	}
}
