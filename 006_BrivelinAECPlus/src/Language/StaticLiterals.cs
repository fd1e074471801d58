// stand-in: resource keys of dialog headers and messages; the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus.Language
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class StaticLiterals
	{
		public const string DialogHeader_TileSeperateElement = "DialogHeader_TileSeperateElement";
		public const string docMngrForm_tree_modifyModelElement = "docMngrForm_tree_modifyModelElement";
		public const string slRoofSurface_RoofCreaseHasNoRoofSurface = "slRoofSurface_RoofCreaseHasNoRoofSurface";
	}
}
