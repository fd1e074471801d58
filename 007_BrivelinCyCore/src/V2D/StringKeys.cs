// stand-in: the resource keys of the 2D objects' messages; returns each key as text.
namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// stand-in for the missing key class: each member gives its own name as text.
	/// </summary>
	internal static class StringKeys
	{
		internal const string ARGUMENTNULLVIEWMAN2D = "ARGUMENTNULLVIEWMAN2D";
		internal const string ERRORMSGNULLREFERENCEVIEWMANDOC = "ERRORMSGNULLREFERENCEVIEWMANDOC";
		internal const string LINEDOESNOTEXIST = "LINEDOESNOTEXIST";
	}
}
