namespace Brivelin.PlugIns.PsiTherm.Printout
{
	/// <summary>
	/// Stand-in for a name table of another version that no file holds: the printout function the
	/// main control sends for the protocol, its own name (the other printouts are sent as plain names).
	/// </summary>
	internal static class PsiPrint
	{
		internal const string PRINTOUT_FUNCTION_PROTOCOL = "PRINTOUT_FUNCTION_PROTOCOL";
	}
}
