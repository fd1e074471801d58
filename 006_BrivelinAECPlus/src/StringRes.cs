// stand-in: a resource name class of the library (its resx is not in the sources); each name gives itself as text.
namespace Brivelin.AECPlus
{
	/// <summary>
	/// stand-in for the missing resource name class: each member gives its own name as text.
	/// </summary>
	internal static class StringRes
	{
		internal const string strHole = "strHole";
	}
}
