namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>The printouts the main control checks against the plug-in's print level (PsiTherm.PrintAec).</summary>
	public enum ePsiTherm_AEC_Number
	{
		eVitras,
		eValue,
	}
}
