// stand-in: the hidden-string table the room pair page reads, in no file; decodes nothing.
namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
	/// <summary>Stand-in for a hidden-string table: the same ids as A.TF, so each gives TF's text ("#id").</summary>
	internal static class EncodedStrings
	{
		internal static string Get(int id)
		{
			return A.TF.L(id);
		}
	}
}
