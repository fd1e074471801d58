// stand-in: the demo marking texts of the printout, hidden strings in no file; each member is its own name.
namespace A
{
	/// <summary>Stand-in name table: each member its own name.</summary>
	internal static class OE
	{
		internal const string prefix = "prefix";
		internal const string postfix = "postfix";
	}
}
