// stand-in: the printout command names of another version, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.Printout
{
	/// <summary>Stand-in name table: each member its own name (the button key the printout compares).</summary>
	internal static class PsiPrint
	{
		internal const string PRINTOUT_FUNCTION_PROTOCOL = "PRINTOUT_FUNCTION_PROTOCOL";
	}
}
