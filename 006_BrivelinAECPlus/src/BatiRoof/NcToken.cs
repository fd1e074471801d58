// stand-in: the NC attribute names of the parts list; the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class NcToken
	{
		internal const string MATERIAL = "MATERIAL";
	}
}
