// stand-in: the resource class of the material list's messages (not had); each text is its key.
namespace Brivelin.MeltaBex.Collections
{
	/// <summary>
	/// Every property returns its own name as a string literal, so a message built from one shows
	/// the key, is never null or empty, and nothing is loaded or cached to produce it.
	/// </summary>
	internal static class Resources
	{
		internal static string S241590_index { get { return "S241590_index"; } }
		internal static string S243353_value { get { return "S243353_value"; } }
		internal static string S243370_CannotBeLessThanNumberOfElements { get { return "S243370_CannotBeLessThanNumberOfElements"; } }
		internal static string S243875_collection { get { return "S243875_collection"; } }
		internal static string S243896_array { get { return "S243896_array"; } }
		internal static string S243907_CannotBeNegative { get { return "S243907_CannotBeNegative"; } }
		internal static string S243964_count { get { return "S243964_count"; } }
		internal static string S243975_ValueNotInCollection { get { return "S243975_ValueNotInCollection"; } }
		internal static string S244062_GreaterThanCount { get { return "S244062_GreaterThanCount"; } }
		/// <summary>
		/// S244121_EqualOrGreaterThanCount, S245480_EqualOrGreaterThanCount and
		/// S245708_EqualOrGreaterThanCount end in the same word but return three different strings,
		/// because the whole name, number included, is the text; a caller comparing texts must use
		/// the full name.
		/// </summary>
		internal static string S244121_EqualOrGreaterThanCount { get { return "S244121_EqualOrGreaterThanCount"; } }
		internal static string S244188_DuplicateElements { get { return "S244188_DuplicateElements"; } }
		internal static string S244279_ElementAlreadyInList { get { return "S244279_ElementAlreadyInList"; } }
		internal static string S244386_capacity { get { return "S244386_capacity"; } }
		internal static string S245371_LessThanZero { get { return "S245371_LessThanZero"; } }
		internal static string S245480_EqualOrGreaterThanCount { get { return "S245480_EqualOrGreaterThanCount"; } }
		/// <summary>
		/// S245599_LessThanZero and S245371_LessThanZero differ in the same way, as do
		/// S243896_array and S250221_array.
		/// </summary>
		internal static string S245599_LessThanZero { get { return "S245599_LessThanZero"; } }
		internal static string S245708_EqualOrGreaterThanCount { get { return "S245708_EqualOrGreaterThanCount"; } }
		internal static string S250221_array { get { return "S250221_array"; } }
		internal static string S250294_arrayIndex { get { return "S250294_arrayIndex"; } }
		internal static string S250315_arrayIndexNotFromArray { get { return "S250315_arrayIndexNotFromArray"; } }
		internal static string S250396_numberOfElementsExceedsArrayBounds { get { return "S250396_numberOfElementsExceedsArrayBounds"; } }
		internal static string S250503_ColListEnumOpCantHappen { get { return "S250503_ColListEnumOpCantHappen"; } }
		internal static string S250588_ColEnumeratorCreationFailed { get { return "S250588_ColEnumeratorCreationFailed"; } }
		/// <summary>
		/// The getters have no backing field, so a read has no side effect and repeated reads give
		/// equal strings.
		/// </summary>
		internal static string S250695_ReadOnly { get { return "S250695_ReadOnly"; } }
	}
}
