// Stand-in wrapper for the licence library (key files, trial counting, dongle): the library itself
// cannot be had, so this wrapper gives the answers of a machine with no licence: nothing is registered,
// every trial has run out, no key file is accepted and no user data is stored. It makes and accepts no key.
namespace Brivelin.PrilaZo.Win32 {
	/// <summary>
	/// The calls of the licence library. Every call refuses.
	/// </summary>
	public static class SevLockApi {
		/// <summary>The user-data fields the callers read.</summary>
		public enum UserData { Company, City, DaysDispatched, Weeks }

		/// <summary>Error code of a key file that is not accepted (no key is accepted).</summary>
		private const int ErrorKeyFile = 3;
		/// <summary>Error code of an unregistered application.</summary>
		private const int ErrorNotRegistered = 5;

		private static int lastError = ErrorNotRegistered;

		/// <summary>No licence library: initialising fails.</summary>
		public static int Init(string key1, string key2, string key3) { lastError = ErrorNotRegistered; return -1; }

		/// <summary>No licence library: starting fails (below 0).</summary>
		public static int StartUp(string appName) { lastError = ErrorNotRegistered; return -1; }

		/// <summary>No trial to give: every day of it counts as used.</summary>
		public static int DaysUsed() { return int.MaxValue; }

		/// <summary>Always expired (1).</summary>
		public static int HasExpired() { return 1; }

		/// <summary>Marking expired changes nothing: it is always expired.</summary>
		public static int SetExpired(int expired) { return 0; }

		/// <summary>Never registered (0).</summary>
		public static int IsRegistered() { return 0; }

		/// <summary>Unregistered: no user data.</summary>
		public static string GetUserData(UserData field) { return ""; }

		/// <summary>No key file is accepted: returns the key-file error.</summary>
		public static int ReadKeyFile(string fileName, int flags) { lastError = ErrorKeyFile; return ErrorKeyFile; }

		/// <summary>The error of the last call.</summary>
		public static int LastErrorCode() { return lastError; }

		/// <summary>No licence of either kind.</summary>
		public static bool WithLicenceVW { get { return false; } }
		public static bool WithLicenceVELVATIX { get { return false; } }
	}
}
