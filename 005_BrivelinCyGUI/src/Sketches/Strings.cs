// stand-in: the hidden-string table of the typed sketch lists; decodes nothing.
namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Messages of the typed list classes. Each lookup gives its key as text.
	/// </summary>
	internal sealed class Strings
	{
		/// <summary>
		/// The private constructor keeps the class from being created, so its texts are reached
		/// only through the static properties.
		/// </summary>
		private Strings()
		{
		}

		/// <summary>
		/// Every getter returns a string literal, and C# interns literals, so two reads give the
		/// same reference and compare equal both by reference and by value.
		/// </summary>
		internal static string AllObjectsMustBeUnique
		{
			get { return "AllObjectsMustBeUnique"; }
		}

		internal static string ArgumentMustBeSmallerThanLength
		{
			get { return "ArgumentMustBeSmallerThanLength"; }
		}

		internal static string ArrayMustBeAtLeastAsLongAsSourceCollectionCount
		{
			get { return "ArrayMustBeAtLeastAsLongAsSourceCollectionCount"; }
		}

		internal static string ArrayMustBeSingleDimension
		{
			get { return "ArrayMustBeSingleDimension"; }
		}

		/// <summary>
		/// Each returned text is spelled exactly like its property name; renaming a property
		/// without changing its literal makes the two differ.
		/// </summary>
		internal static string CapacityMustBeAtLeastAsMuchAsCount
		{
			get { return "CapacityMustBeAtLeastAsMuchAsCount"; }
		}

		internal static string CurrentMustBeValid
		{
			get { return "CurrentMustBeValid"; }
		}

		internal static string IndexAndCountMustNotExceedCount
		{
			get { return "IndexAndCountMustNotExceedCount"; }
		}

		internal static string IndexMustBeSmallerOrEqualToCount
		{
			get { return "IndexMustBeSmallerOrEqualToCount"; }
		}

		/// <summary>
		/// This key differs from the one above only by its MinusOne ending, so take care not to
		/// swap the two when picking one.
		/// </summary>
		internal static string IndexMustBeSmallerOrEqualToCountMinusOne
		{
			get { return "IndexMustBeSmallerOrEqualToCountMinusOne"; }
		}

		internal static string IndexMustBeZeroOrPositive
		{
			get { return "IndexMustBeZeroOrPositive"; }
		}

		internal static string ListMustBeWritable
		{
			get { return "ListMustBeWritable"; }
		}

		internal static string ListMustHoldOnlyUniqueObjects
		{
			get { return "ListMustHoldOnlyUniqueObjects"; }
		}

		internal static string ListMustNotBeModifiedInForeach
		{
			get { return "ListMustNotBeModifiedInForeach"; }
		}

		/// <summary>
		/// This key and IndexMustBeZeroOrPositive are separate texts, though both name a lower
		/// bound of zero.
		/// </summary>
		internal static string ValueMustBeZeroOrPositive
		{
			get { return "ValueMustBeZeroOrPositive"; }
		}
	}
}
