namespace Brivelin.CyGUI
{
	/// <summary>
	/// Names of string resources read through ResourceHelper.GetString.
	/// </summary>
	internal sealed class ResourceConstants
	{
		private ResourceConstants()
		{
		}

		public const string CaptionClassTitleName = "CaptionClassTitleName";
		public const string CaptionClassIntersectorLabel = "CaptionClassIntersectorLabel";
	}
}
