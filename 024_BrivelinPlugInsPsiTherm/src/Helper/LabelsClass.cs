// stand-in: the product labels of another version, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.Helper
{
	/// <summary>Stand-in name table: each member its own name.</summary>
	internal static class LabelsClass
	{
		internal const string GetProductName = "GetProductName";
	}
}
