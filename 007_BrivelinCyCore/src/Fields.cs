// stand-in: the core's serialization field names; returns each name as text.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class Fields
	{
		internal const string Position = "Position";
		internal const string Rotation = "Rotation";
	}
}
