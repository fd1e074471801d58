// stand-in: the resource names of the core's tool prompts; returns each name as text.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class CoreStringNames
	{
		internal const string STATUSBARPROMPTMULTICOPYINCREASE = "STATUSBARPROMPTMULTICOPYINCREASE";
		internal const string STATUSBARPROMPTMULTICOPYSTART = "STATUSBARPROMPTMULTICOPYSTART";
		internal const string TOOLBOINTWITHOFFSET = "TOOLBOINTWITHOFFSET";
	}
}
