// stand-in: the battens' default keys (config category and option names); the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class Strings
	{
		internal const string ROOF_OPTIONS = "ROOF_OPTIONS";

		internal static class BATTENS
		{
			internal const string CREATE_BATTENS = "CREATE_BATTENS";
			internal const string EAVES_TYPE = "EAVES_TYPE";
			internal const string FIRSTLATHIN_DISTANCE = "FIRSTLATHIN_DISTANCE";
			internal const string FIRST_LATH_LOCATION = "FIRST_LATH_LOCATION";
			internal const string FIX_LATHING_DISTANCE = "FIX_LATHING_DISTANCE";
			internal const string IS_PROJECTION_ABOUT = "IS_PROJECTION_ABOUT";
			internal const string LASTLATHING_DISTANCE = "LASTLATHING_DISTANCE";
			internal const string LATHING_DISTANCE = "LATHING_DISTANCE";
			internal const string LATH_HEIGHT = "LATH_HEIGHT";
			internal const string LATH_WIDTH = "LATH_WIDTH";
			internal const string NUM_BRICKS = "NUM_BRICKS";
			internal const string OFFSET = "OFFSET";
			internal const string RIDGELATHING_DISTANCE = "RIDGELATHING_DISTANCE";
			internal const string ROOF_DISTANCE = "ROOF_DISTANCE";
			internal const string TYPE_SELECTION = "TYPE_SELECTION";
		}
	}
}
