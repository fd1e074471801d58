// stand-in: the hidden ids of the core's warning texts; returns each name as text (read through L1cr).
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class WarningStrings
	{
		internal const string MustBeOfTypeSelection = "MustBeOfTypeSelection";
		internal const string MustBeOfTypeSnapData = "MustBeOfTypeSnapData";
		internal const string NorthArrowPropertiesRequired = "NorthArrowPropertiesRequired";
		internal const string SourceMustNotBeNull = "SourceMustNotBeNull";
	}
}
