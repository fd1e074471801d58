// stand-in: the panel cross section type names; the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus.Language
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class String
	{
		public const string strDoubleU = "strDoubleU";
		public const string strFourU = "strFourU";
		public const string strHatProfile = "strHatProfile";
		public const string strHatProfileLarge = "strHatProfileLarge";
		public const string strHatProfileSingle = "strHatProfileSingle";
		public const string strSingleU = "strSingleU";
		public const string strThreeHatProfile = "strThreeHatProfile";
		public const string strThreeU = "strThreeU";
	}
}
