// stand-in: the library's resource name class (its resx is not in the sources); each name gives itself as text.
namespace Brivelin.AECPlus
{
	/// <summary>
	/// stand-in for the missing resource name class: each member gives its own name as text.
	/// </summary>
	internal static class Resource
	{
		internal const string OverriddenDoubleCreaseProperties = "OverriddenDoubleCreaseProperties";
		internal const string strAutomatedMatEdit = "strAutomatedMatEdit";
		internal const string strBeamDialogDefaults = "strBeamDialogDefaults";
		internal const string strBeamSelectTargetBeams = "strBeamSelectTargetBeams";
		internal const string strBeamTransparentText = "strBeamTransparentText";
		internal const string strButtonText = "strButtonText";
		internal const string strContextMenu = "strContextMenu";
		internal const string strManuelMatEdit = "strManuelMatEdit";
		internal const string strMarius20 = "strMarius20";
		internal const string strSelect = "strSelect";
	}
}
