// stand-in: the tie pieces' resource keys and attribute name; the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class ResourceConstString
	{
		public const string AECPlus_RoofTiePieces_Modi_SecondPropHeightAttri = "AECPlus_RoofTiePieces_Modi_SecondPropHeightAttri";
		public const string AECPlus_RoofTiePieces_TiePiecesInsertIntoRoof = "AECPlus_RoofTiePieces_TiePiecesInsertIntoRoof";
		public const string InstantBeam = "InstantBeam";
		public const string SecondPropHeight = "SecondPropHeight";
	}
}
