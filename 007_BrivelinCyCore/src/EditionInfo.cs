namespace Brivelin.CyCore
{
	/// <summary>
	/// The special edition the application runs as, if any: its key and its display name. None is
	/// set until SetSpecialEdition is called.
	/// </summary>
	public sealed class EditionInfo
	{
		private static string s_key;
		private static string s_name;

		/// <summary>
		/// Key of the special edition; null when the application is no special edition.
		/// </summary>
		public static string SpecialEdition
		{
			get { return s_key; }
		}

		/// <summary>
		/// Display name of the special edition; null when there is none.
		/// </summary>
		public static string Name
		{
			get { return s_name; }
		}

		public void SetSpecialEdition(string key, string name)
		{
			s_key = key;
			s_name = name;
		}
	}
}
