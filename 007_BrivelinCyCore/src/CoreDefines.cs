// stand-in: the core's hidden option names; returns each name as text.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class CoreDefines
	{
		internal const string DEF_Name = "DEF_Name";
	}
}
