namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>The entry format of the boundary table lists, in no file: the one the U-value section page gives the same entries.</summary>
	internal static class Resources
	{
		internal const string BOUNDARY_ENTRY_FORMAT = "{0} {1}";
	}
}
