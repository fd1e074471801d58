namespace Brivelin.CyCore
{
	/// <summary>
	/// Null tests the dialog data classes write as def.ISNULL / def.NNUL.
	/// </summary>
	internal static class def
	{
		internal static bool ISNULL(object value)
		{
			return value == null;
		}

		internal static bool NNUL(object value)
		{
			return value != null;
		}
	}
}
