// stand-in: the psi value tables' texts of another version, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
	/// <summary>Stand-in name table: each member its own name.</summary>
	internal static class AppTexts
	{
		internal const string AppendText = "AppendText";
		internal const string IC = "IC";
		internal const string MessageWritTheExpressionCorrectly = "MessageWritTheExpressionCorrectly";
		internal const string PsiWPsiValue = "PsiWPsiValue";
		internal const string RP = "RP";
		internal const string SummeL2D = "SummeL2D";
		internal const string SummeL2D_m_UxLxFSum_eq_Delta_PsiValue = "SummeL2D_m_UxLxFSum_eq_Delta_PsiValue";
		internal const string TR = "TR";
		internal const string UxLxFSum = "UxLxFSum";
		internal const string ValueFormat = "ValueFormat";
	}
}
