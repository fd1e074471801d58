// stand-in: the roof surface list's resource keys; the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class StringCode
	{
		public const string SL_Blank = "SL_Blank";
		public const string SL_RegisterSurfaceDormerName = "SL_RegisterSurfaceDormerName";
		public const string SL_RegisterSurfaceDormerSurfaceName = "SL_RegisterSurfaceDormerSurfaceName";
		public const string SL_RegisterSurfaceHoleName = "SL_RegisterSurfaceHoleName";
		public const string SL_RegisterSurfaceRoofName = "SL_RegisterSurfaceRoofName";
		public const string SL_RegisterSurfaceRoofSurfaceName = "SL_RegisterSurfaceRoofSurfaceName";
	}
}
