using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>The material database the details' materials come from.</summary>
	internal static class g_CHWK
	{
		/// <summary>
		/// The built-in material database file, named as 013's AECMaterialDatabase.ReadDatabase names it
		/// (the same resource call); the details share it, so props selects nothing.
		/// </summary>
		public static string GetMaterialName(PsiDetailProperties props)
		{
			return System.IO.Path.Combine(GlobalConfig.AppCulturePath, Brivelin.CyAEC.ResourceHelper.GetString("BuiltInMaterialDatabaseName") + CyConfig.DefaultConfigExtension);
		}
	}
}
