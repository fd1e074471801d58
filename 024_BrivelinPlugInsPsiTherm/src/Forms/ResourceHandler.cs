namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>
	/// Stand-in for a resource name table of another version that no file holds: each member is its
	/// own name, the key the plug-in's ResourceHelper is asked for.
	/// </summary>
	internal static class ResourceHandler
	{
		public const string IDR_CL_DLG_Default_QU_ChangeTemperature = "IDR_CL_DLG_Default_QU_ChangeTemperature";
		public const string IDR_CL_DLG_Default_QU_ResetCalculation = "IDR_CL_DLG_Default_QU_ResetCalculation";
		public const string IDR_CL_DLG_Default_WA_ChangeTemperature = "IDR_CL_DLG_Default_WA_ChangeTemperature";
		public const string IDR_CL_DLG_Default_WA_ResetCalculation = "IDR_CL_DLG_Default_WA_ResetCalculation";
		public const string IDR_CL_DLG_Warning_AP_EditorAppDeprecated = "IDR_CL_DLG_Warning_AP_EditorAppDeprecated";
		public const string IDR_CL_DLG_Warning_QU_InvalidDialogCall = "IDR_CL_DLG_Warning_QU_InvalidDialogCall";
	}
}
