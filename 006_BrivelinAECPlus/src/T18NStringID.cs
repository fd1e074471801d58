// stand-in: the double rafter's resource key; the name class is in no file, each member gives its own name.
namespace Brivelin.AECPlus
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	internal static class T18NStringID
	{
		internal static class Elements
		{
			internal static class Common
			{
				public const string JOINT_BEAM_DOUBLE_RAFTER = "JOINT_BEAM_DOUBLE_RAFTER";
			}
		}
	}
}
