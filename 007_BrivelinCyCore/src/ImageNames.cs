// stand-in: the hidden ids of the core's image names; returns each name as text (read through L1cr).
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class ImageNames
	{
		internal const string BoatScalingPageMini = "BoatScalingPageMini";
		internal const string CyDialogPropertySettings = "CyDialogPropertySettings";
	}
}
