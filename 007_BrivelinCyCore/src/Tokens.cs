// stand-in: the core's hidden message tokens; returns each name as text.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class Tokens
	{
		internal const string T_NullArgument = "T_NullArgument";
	}
}
