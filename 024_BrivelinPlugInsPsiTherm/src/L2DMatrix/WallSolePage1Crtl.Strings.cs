// stand-in: the sole page's texts, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
	/// <summary>Stand-in name table: each member its own name.</summary>
	internal static class LoggingMsgId
	{
		internal const string EO_SOLE_ON_EARTH = "EO_SOLE_ON_EARTH";
		internal const string EO_SOLE_ON_EARTH_INFO = "EO_SOLE_ON_EARTH_INFO";
		internal const string EO_SOLE_ON_EARTH_INFO2 = "EO_SOLE_ON_EARTH_INFO2";
		internal const string cBR = "cBR";
	}

	/// <summary>Stand-in name table: each member its own name.</summary>
	internal static class WallSolePage1Crtl_baseStrs
	{
		internal const string st00001 = "st00001";
	}
}
