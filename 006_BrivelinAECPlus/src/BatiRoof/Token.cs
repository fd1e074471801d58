// stand-in: the tie piece's serialization and default keys; the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class Token
	{
		internal const string Create = "Create";
		internal const string CreateTiePieceDrillPurlin = "CreateTiePieceDrillPurlin";
		internal const string CreateTiePieceDrillRafter = "CreateTiePieceDrillRafter";
		internal const string CutProjection = "CutProjection";
		internal const string Height = "Height";
		internal const string LapDepth = "LapDepth";
		internal const string PurlinIndex = "PurlinIndex";
		internal const string RidgeOffset = "RidgeOffset";
		internal const string SupportHeight = "SupportHeight";
		internal const string TiePieceAlignment = "TiePieceAlignment";
		internal const string TiePieceDrillDiameterPurlin = "TiePieceDrillDiameterPurlin";
		internal const string TiePieceDrillDiameterRafter = "TiePieceDrillDiameterRafter";
		internal const string TiePieceLocation = "TiePieceLocation";
		internal const string TiePieceType = "TiePieceType";
		internal const string Width = "Width";
	}
}
