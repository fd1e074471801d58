namespace Brivelin.PrilaZo.Configuration
{
	/// <summary>
	/// The text forms CyConfigOption writes for drawing values; each matches what its ReadValue
	/// parses back (fields split on ';', or the "X=" / "Y=" markers for PointF).
	/// </summary>
	internal static class DataLocalization
	{
		public const string SYSTEM_COLOR = "{0};{1};{2};{3}";
		public const string SYSTEM_POINTL = "{0};{1}";
		public const string SYSTEM_POINTFL = "{{X= {0}, Y={1}}}";
		public const string SYSTEM_RECTANGLEFL = "{{X= {0}, Y= {1}, Width= {2}, Height= {3}}}";
	}
}
