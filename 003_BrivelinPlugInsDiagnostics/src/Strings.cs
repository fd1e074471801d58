// stand-in: the plug-in's hidden constant texts (resource and GUID names); returns each name as text (G8 and G9, read as GUID texts, the GUID the name gives).
namespace Brivelin.PlugIns.Diagnostics
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class Strings
	{
		internal const string B_Diagnostics = "B_Diagnostics";
		internal const string B_Diagnostics_Crypto = "B_Diagnostics_Crypto";
		internal const string B_Diagnostics_Hardware = "B_Diagnostics_Hardware";
		internal const string B_Diagnostics_Logfile = "B_Diagnostics_Logfile";
		internal const string B_Diagnostics_Test = "B_Diagnostics_Test";
		internal const string CategoryName = "CategoryName";
		internal const string CryptoSub_Click = "CryptoSub_Click";
		internal const string Diagnostics = "Diagnostics";
		internal const string DiagnosticsAuthor = "DiagnosticsAuthor";
		internal const string DiagnosticsDescription = "DiagnosticsDescription";
		internal const string G1 = "G1";
		internal const string G2 = "G2";
		internal const string G3 = "G3";
		internal const string G4 = "G4";
		internal const string G5 = "G5";
		internal const string G6 = "G6";
		internal const string G7 = "G7";
		internal static readonly string G8 = ResourceHelper.GetGuid("G8").ToString();
		internal static readonly string G9 = ResourceHelper.GetGuid("G9").ToString();
		internal const string Tool2_Click = "Tool2_Click";
		internal const string Tool4_Click = "Tool4_Click";
		internal const string Tool6_Click = "Tool6_Click";
		internal const string Tool9_Click = "Tool9_Click";
		internal const string ToolName = "ToolName";
		internal const string ToolName3 = "ToolName3";
		internal const string ToolName5 = "ToolName5";
		internal const string ToolName7 = "ToolName7";
	}
}
