// stand-in: the core's error message names of another version (013's stairs read them); each member gives its own name as text.
namespace Brivelin.CyCore
{
	/// <summary>
	/// stand-in for the missing name class: each member gives its own name as text.
	/// </summary>
	public static class CyCoreErrorMessages
	{
		public const string ErrorWhileUpdatingPreview = "ErrorWhileUpdatingPreview";
		public const string IndexOutsideOfArray = "IndexOutsideOfArray";
	}
}
