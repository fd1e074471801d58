// Stand-in wrapper for the licence library (see SevLockApi): it answers as on a machine with no licence
// and no dongle. It makes and accepts no key; its key and user fields are empty.
namespace Brivelin.PrilaZo.Win32 {
	/// <summary>
	/// The higher-level licence checks over <see cref="SevLockApi"/>. Every check refuses.
	/// </summary>
	public static class SevLockHelper {
		/// <summary>Initialising the licence library fails (below 0).</summary>
		public static int InitSevlock(string appId) { return SevLockApi.StartUp(appId); }

		/// <summary>Initialises access for the application; true only when the library starts (never).</summary>
		public static bool InitializeAccess(string appId, int trialDays) {
			SevLockApi.Init("", "", "");
			return SevLockApi.StartUp(appId) == 1;
		}

		/// <summary>Licensed only when registered and not expired (never).</summary>
		public static bool IsLicensed(string appId, int trialDays, string licenceNumber) {
			return InitializeAccess(appId, trialDays) && SevLockApi.IsRegistered() != 0 && SevLockApi.HasExpired() == 0;
		}

		/// <summary>Trial days left: none.</summary>
		public static int TrialDaysLeft(string appId) { return 0; }

		/// <summary>The licence level under the given licence: none (-1).</summary>
		public static int CheckUnderLic(string licence) { return -1; }

		/// <summary>No demo day used (below 0): no licence at all.</summary>
		public static int DemoUserDayUsed { get { return -1; } }
		/// <summary>Not a student licence (0).</summary>
		public static int IsStudent { get { return 0; } }
		/// <summary>No dongle is found.</summary>
		public static bool IsDongleExist { get { return false; } }
		/// <summary>The error reported when the special licence finds no dongle.</summary>
		public static int SpecialVWLicenceErrorCode { get { return SevLockApi.LastErrorCode(); } }
		/// <summary>No other info stored.</summary>
		public static long UserOtherInfoL { get { return 0; } }

		public static string UserCompany { get { return ""; } }
		public static string UserLicenseKey { get { return ""; } }
		public static string LicenseSeller { get { return ""; } }
		public static string FixOfficeLine { get { return ""; } }
		public static string StrHot { get { return ""; } }
		public static string KeyStudent { get { return ""; } }
		public static string KeyDemo { get { return ""; } }
		public static string KeyAppID { get { return ""; } }
		public static string KeyVersion { get { return ""; } }
	}
}
