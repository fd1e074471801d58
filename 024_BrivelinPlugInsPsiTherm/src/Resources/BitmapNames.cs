// stand-in: the picture names of another version, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.Resources
{
	/// <summary>Stand-in name table: each member its own name (the resource helper's picture keys).</summary>
	internal static class BitmapNames
	{
		internal const string borderlegend_sta = "borderlegend_sta";
		internal const string boundary_sta = "boundary_sta";
		internal const string deofaultparameters_sta = "deofaultparameters_sta";
		internal const string geometryview_sta = "geometryview_sta";
		internal const string heatflow_sta = "heatflow_sta";
		internal const string matLegende_sta = "matLegende_sta";
		internal const string psi_sta = "psi_sta";
		internal const string uwert_sta = "uwert_sta";
	}
}
