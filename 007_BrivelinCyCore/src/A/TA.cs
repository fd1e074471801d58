/*
 * Implements the application's license component on top of the SevLock helper and API. The
 * constructor caches display strings and the assembly version, then classifies the license state
 * and writes it into the shared Application.Version flags: demo, student, trial days, company, key
 * and seller. Every property that queries SevLockApi first calls InitializeAccess with
 * ApplicationID and the static trialDays. trialDays and serial are static, so SetTrialDaysLeft
 * changes them for all instances, but only for initialization calls made after it.
 */
using System;
using System.IO;
using System.Reflection;
using Brivelin.CyCore.Licensing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;

namespace A
{
    class TA : ILicenseComponent
    {
        private const string DoneMarker = "CAADone";
        private readonly string text;
        private readonly string manage;
        private readonly string manageDescription;
        private readonly string version;

        /// <summary>
        /// The three strings and the version are fixed for the lifetime of the instance. Because
        /// the license classification also runs here, creating a TA always updates the global
        /// Application.Version.
        /// </summary>
        public TA()
        {
            text = Brivelin.CyCore.ResourceHelper.GetString(UA.L(68402));
            manage = Brivelin.CyCore.ResourceHelper.GetString(UA.L(68427));
            manageDescription = Brivelin.CyCore.ResourceHelper.GetString(UA.L(68385));
            version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
            InitializeLicenseInfo();
        }

        /// <summary>
        /// This is shared by all instances and starts at 14. Only SetTrialDaysLeft changes it, so
        /// it must be called before the InitializeAccess calls that should use the new length.
        /// </summary>
        private static int trialDays = 14;
        /// <summary>
        /// This stays null until SetTrialDaysLeft matches one of its four keys.
        /// </summary>
        private static string serial = null;

        public static string Serial
        {
            get
            {
                return serial;
            }
        }

        /// <summary>
        /// The results go into the global Application.Version, not a return value. After the reset,
        /// the first matching branch wins: a negative InitSevlock result means demo with 0 days; a
        /// DemoUserDayUsed of 0 or more means demo that keeps trialDays; IsStudent equal to 1 means
        /// student with 0 days; otherwise access is initialized and an unregistered result falls
        /// back to demo with 0 days. On an exception only the stack trace is logged, and any fields
        /// already written keep their values.
        /// </summary>
        private void InitializeLicenseInfo()
        {
            try
            {

                // These defaults are set before the branches so each branch only has to override
                // what differs.
                Brivelin.CyCore.Application.Version.Demo = false;
                Brivelin.CyCore.Application.Version.TrialDaysLeft = trialDays;

                if (Brivelin.PrilaZo.Win32.SevLockHelper.InitSevlock(ApplicationID) < 0)
                {
                    Brivelin.CyCore.Application.Version.TrialDaysLeft = 0;
                    Brivelin.CyCore.Application.Version.Demo = true;
                }
                else if (SevLockHelper.DemoUserDayUsed >= 0)
                {
                    Brivelin.CyCore.Application.Version.Demo = true;
                }
                else if (SevLockHelper.IsStudent == 1)
                {
                    Brivelin.CyCore.Application.Version.TrialDaysLeft = 0;
                    Brivelin.CyCore.Application.Version.Student = true;
                }
                else
                {
                    // The return value is discarded. As in the other queries of this class,
                    // InitializeAccess is called before IsRegistered.
                    bool hw = SevLockHelper.InitializeAccess(ApplicationID, trialDays);

                    if (SevLockApi.IsRegistered() == 0)
                    {
                        Brivelin.CyCore.Application.Version.TrialDaysLeft = 0;
                        Brivelin.CyCore.Application.Version.Demo = true;
                    }
                }

                // Student licenses take the company text from resources instead of from the lock.
                if (Brivelin.CyCore.Application.Version.Student)
                {
                    Brivelin.CyCore.Application.Version.LicenceCompany = Brivelin.CyCore.ResourceHelper.GetString(UA.L(6354));
                }
                else
                {
                    Brivelin.CyCore.Application.Version.LicenceCompany = SevLockHelper.UserCompany;
                }

                // The same UserLicenseKey value is stored both as Licencekey and as LicenceNumber.
                Brivelin.CyCore.Application.Version.Licencekey = SevLockHelper.UserLicenseKey;

                string ll = SevLockHelper.UserLicenseKey;
                Brivelin.CyCore.Application.Version.LicenceNumber = ll;

                string sel = SevLockHelper.LicenseSeller;
                Brivelin.CyCore.Application.Version.LicenceSeller = sel;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Maps four keys to a trial length of 60, 30, 45 or 60 days and stores value as the
        /// serial. For any other ver, neither field changes. The constructor's classification has
        /// already run with the earlier length, so only later SevLock calls see the change.
        /// </summary>
        internal void SetTrialDaysLeft(string ver, string value)
        {
            if (ver == UA.L(124179))
            {
                trialDays = 60;
                serial = value;
            }
            else if (ver == UA.L(124194))
            {
                trialDays = 30;
                serial = value;
            }
            else if (ver == UA.L(124205))
            {
                trialDays = 45;
                serial = value;
            }
            else if (ver == UA.L(124216))
            {
                trialDays = 60;
                serial = value;
            }
        }

        public string ApplicationID
        {
            get
            {
                return UA.L(124164);
            }
        }

        /// <summary>
        /// This returns true when IsRegistered is non-zero.
        /// </summary>
        public bool IsLicensed
        {
            get
            {
                bool hw = SevLockHelper.InitializeAccess(ApplicationID, trialDays);
                return SevLockApi.IsRegistered() != 0;
            }
        }

        public int TrialDaysLeft
        {
            get
            {
                // Unlike the other queries, this neither calls InitializeAccess nor passes
                // trialDays.
                return SevLockHelper.TrialDaysLeft(ApplicationID);
            }
        }

        /// <summary>
        /// When the trial has expired, this also zeroes the global
        /// Application.Version.TrialDaysLeft. It never raises that value again when the trial has
        /// not expired.
        /// </summary>
        public bool TrialExpired
        {
            get
            {
                bool hw = SevLockHelper.InitializeAccess(ApplicationID, trialDays);
                if (SevLockApi.HasExpired() != 0)
                {
                    Brivelin.CyCore.Application.Version.TrialDaysLeft = 0;
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Returns 9 for a missing file without touching the lock, 0 when an exception is caught,
        /// and otherwise the ReadKeyFile code. A caught exception and a ReadKeyFile result of 0
        /// therefore give the same value.
        /// </summary>
        public int ReadLicenseFile(string path)
        {
            try
            {
                if (!File.Exists(path))
                {
                    return 9;
                }

                bool hw = SevLockHelper.InitializeAccess(ApplicationID, trialDays);

                return SevLockApi.ReadKeyFile(path, 0);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return 0;
            }
        }

        public int LastErrorCode
        {
            get
            {
                bool hw = SevLockHelper.InitializeAccess(ApplicationID, trialDays);
                // The native error code is cast to int before it is returned.
                return (int)SevLockApi.LastErrorCode();
            }
        }

        public string Manage
        {
            get
            {
                return manage;
            }
        }

        public string ManageDescription
        {
            get
            {
                return manageDescription;
            }
        }

        public string Text
        {
            get
            {
                return text;
            }
        }

        public string Version
        {
            get
            {
                return version;
            }
        }
    }
}
