using System;

namespace Brivelin.PrilaZo.Threading
{
	/// <summary>
	/// Hands out ids that are unique across threads (used as default names of preview objects).
	/// </summary>
	public class BrivelinThreadManager
	{
		public BrivelinThreadManager()
		{
		}

		/// <summary>
		/// A new id on every call.
		/// </summary>
		public string GetUniqueID()
		{
			return Guid.NewGuid().ToString();
		}
	}
}
