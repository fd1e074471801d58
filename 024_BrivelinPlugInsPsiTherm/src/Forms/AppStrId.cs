namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>
	/// Stand-in for a resource name table of another version that no file holds: each member is its
	/// own name, the key the plug-in's ResourceHelper is asked for.
	/// </summary>
	internal static class AppStrId
	{
		public const string IDS_WORKSPICTURE_TOOLTIP = "IDS_WORKSPICTURE_TOOLTIP";
		public const string IDS_PSIHI_LEGEND = "IDS_PSIHI_LEGEND";
		public const string IDS_PICTURE_TO = "IDS_PICTURE_TO";
	}
}
