/*
 * Manages licensing through LicClient32.dll. Add records pairs of license bit and product format.
 * IsValid maps a format to its bit through GetBit, then CheckLicense queries the native type and
 * expiration date. CheckLicense caches licenseType, expirationDate, daysRemaining and hasTimeLeft,
 * which the read-only properties report. The three callback delegates are static and created once,
 * then handed to L by SetCallBackFunctions. Failures in Create, SetCallBackFunctions, Add and
 * CheckLicense show a message box with codes 1002 to 1005.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Text;
using System.Collections.Generic;
using System.Xml.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;

namespace A
{
    internal partial class LicensingManager
    {
        /// <summary>
        /// Packed with no padding, and its string marshals as Unicode. OnGracePeriod uses Message
        /// as the box text and Buttons as the button set.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Unicode)]
        public struct GracePeriodResult
        {
            public string Message;
            public System.Windows.Forms.MessageBoxButtons Buttons;
        }

        /// <summary>
        /// The three delegates live in static fields, so they stay reachable for as long as the
        /// type is loaded. That covers the whole time native code may hold them after
        /// SetCallBackFunctions.
        /// </summary>
        private static LicensingManager.EventCallback eventCallback;

        private static LicensingManager.UpdateCallback updateCallback;

        private static LicensingManager.GracePeriodCallback gracePeriodCallback;

        private string expirationDate;

        private string clientInfo;

        private int licenseType;

        private bool hasTimeLeft;

        /// <summary>
        /// bits and formats are parallel lists: formats[i] is the product for bits[i]. Add appends
        /// to both together, and GetBit relies on the shared index.
        /// </summary>
        private List<int> bits;

        private List<string> formats;

        /// <summary>
        /// -1 until CheckLicense gets past a non-negative license type. DaysUntil also returns -1
        /// on a parse failure.
        /// </summary>
        private int daysRemaining;

        public const int Code246 = 246;

        public const int Code247 = 247;

        public const int Code248 = 248;

        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Unicode)]
        private delegate void EventCallback(string str, int intVal);

        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Unicode)]
        private delegate void UpdateCallback(string strVersion, string strLink, bool bMandatory);

        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Unicode)]
        private delegate DialogResult GracePeriodCallback(LicensingManager.GracePeriodResult AGracePeriodResult);

        /// <summary>
        /// License type codes. CheckLicense accepts 0, 1 and 3. IsEvaluationOver, IsLicensed and
        /// IsEvaluation compare against 2, 1 and 0.
        /// </summary>
        public const int LicenseNotChecked = -3;

        public const int LicenseError = -2;

        private const int LicenseInvalid = -1;

        private const int LicenseEvaluation = 0;

        private const int LicensePro = 1;

        private const int LicenseEvaluationOver = 2;

        private const int LicenseOther = 3;

        [DllImport("LicClient32.dll", EntryPoint = "Add", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern int AddLicense(string bit);

        [DllImport("LicClient32.dll", EntryPoint = "GetNetClientInfo", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern string GetNetClientInfo(string bit);

        [DllImport("LicClient32.dll", EntryPoint = "Release", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern bool ReleaseLicense(string bit);

        [DllImport("LicClient32.dll", EntryPoint = "ReturnLicType", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern int ReturnLicType(string bit);

        [DllImport("LicClient32.dll", EntryPoint = "CheckExpiration", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern bool CheckExpiration(string bit);

        [DllImport("LicClient32.dll", EntryPoint = "ReturnExpirationDate", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern string ReturnExpirationDate(string bit);

        [DllImport("LicClient32.dll", EntryPoint = "Destroy", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern void Destroy();

        [DllImport("LicClient32.dll", EntryPoint = "ReturnAddOnLic", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern int ReturnAddOnLic(string bit);

        [DllImport("LicClient32.dll", EntryPoint = "Check4Update", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern void Check4Update(string version, string link, string product);

        [DllImport("LicClient32.dll", EntryPoint = "GetSHA1", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern string GetSHA1(string text);

        internal LicensingManager()
        {
            this.expirationDate = "";
            this.clientInfo = "";
            // -3 is LicenseNotChecked, so every type property reads false until CheckLicense runs.
            this.licenseType = -3;
            this.hasTimeLeft = true;
            this.bits = new List<int>();
            this.formats = new List<string>();
            this.daysRemaining = -1;
            // Only the first instance creates the delegates. Later instances reuse the same
            // objects.
            if (LicensingManager.eventCallback == null)
            {
                LicensingManager.eventCallback = new LicensingManager.EventCallback(LicensingManager.OnEvent);
                LicensingManager.updateCallback = new LicensingManager.UpdateCallback(LicensingManager.OnUpdate);
                LicensingManager.gracePeriodCallback = new LicensingManager.GracePeriodCallback(LicensingManager.OnGracePeriod);
            }
        }

        static LicensingManager()
        {
        }

        /// <summary>
        /// External callback defined by licensing for on-event interaction.
        /// </summary>
        /// <param name="str">an ignored event identifier</param>
        /// <param name="intVal"></param>
        public static void OnEvent(string str, int intVal)
        {
        }

        /// <summary>
        /// Shows version, link and the mandatory flag in one box, joined by the value of
        /// PC.L(4721).
        /// </summary>
        public static void OnUpdate(string version, string link, bool mandatory)
        {
            DialogResult cb = MessageBox.Show(version + PC.L(4721) + link + PC.L(4721) + mandatory.ToString());
        }

        /// <summary>
        /// Hands the user's button choice back to the native caller as the result.
        /// </summary>
        public static DialogResult OnGracePeriod(LicensingManager.GracePeriodResult result)
        {
            return MessageBox.Show(result.Message, PC.L(7021), result.Buttons);
        }

        /// <summary>
        /// Provides a licensing instance, or null if it could not be created.
        /// </summary>
        /// <returns>A licensing instance.</returns>
        public static LicensingManager Create()
        {
            try
            {
                LicensingManager prtMain = new LicensingManager();
                // An exception from this call makes Create show error 1002 and return null, even
                // though the instance was already built.
                LicensingManager.L(PC.L(7032));
                return prtMain;
            }
            catch (Exception)
            {
                LicensingManager.ShowLicenseError(1002);
                return null;
            }
        }

        /// <summary>
        /// Shows a message box with the license error code appended to the message.
        /// </summary>
        /// <param name="licReturnErrCode"></param>
        private static void ShowLicenseError(int licReturnErrCode)
        {
            string str = String.Concat(ResourceHelper.GetString(PC.L(7043)), licReturnErrCode.ToString());
            string strType = ResourceHelper.GetString(PC.L(7088));
            DialogResult prtReturnVal = MessageBox.Show(str, strType, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        public void SetCallBackFunctions(bool enableEvents, bool enableUpdates, string vendor)
        {
            try
            {
                string vendorInfo = vendor;
                string userApp = "";
                string strNetHaspInfo = "";
                // Passes the two flags, the vendor text, two empty strings and the three static
                // delegates.
                LicensingManager.L(enableEvents, enableUpdates, vendorInfo, userApp, strNetHaspInfo, eventCallback, updateCallback, gracePeriodCallback);
            }
            catch (Exception)
            {
                LicensingManager.ShowLicenseError(1003);
            }
        }

        /// <summary>
        /// Add a lock/lic key to the memSpace.
        /// </summary>
        /// <param name="nBit">Bit with license for NHSL</param>
        /// <param name="format">Product format.</param>
        /// <returns>-1 if already added, -2 on error, otherwise the result of the native call</returns>
        public int Add(int nBit, string format)
        {
            try
            {
                // A bit already present is rejected with -1, and neither list changes.
                if (!this.bits.Contains(nBit))
                {
                    this.bits.Add(nBit);
                    this.formats.Add(format);
                    // The native result is returned as is. If this call throws, the bit and format
                    // have already been recorded.
                    return LicensingManager.AddLicense(nBit.ToString());
                }
                else
                {
                    return -1;
                }
            }
            catch (Exception)
            {
                LicensingManager.ShowLicenseError(1004);
                return -2;
            }
        }

        /// <summary>
        /// Is the license valid for the bit. Check all conditions.
        /// </summary>
        /// <param name="format">Format.</param>
        /// <returns>True if the license is valid.</returns>
        public bool IsValid(string format)
        {
            // 0 is returned for the format matched in GetBit and counts as valid without any
            // native call. An unknown format gives -1 and is invalid.
            int num = this.GetBit(format);
            if (num == 0)
            {
                return true;
            }
            if (num > 0)
            {
                return this.CheckLicense(num);
            }
            return false;
        }

        /// <summary>
        /// Gets the bit for the format if one was locked into the license
        /// </summary>
        /// <param name="format">Which product</param>
        /// <returns>The bit for that product</returns>
        public int GetBit(string format)
        {
            string str = "";
            // Builds the comparison text from seven pieces. PC.L(7120) appears twice.
            str += PC.L(7117);
            str += PC.L(7120);
            str += PC.L(7120);
            str += PC.L(7123);
            str += PC.L(7126);
            str += PC.L(7129);
            str += PC.L(7132);
            // Case-insensitive, so any casing of that text maps to bit 0.
            if (String.Compare(format, str, true) == 0)
            {
                return 0;
            }
            int num = 0;
            // Returns the bit for the first format that matches without regard to case. After
            // Add(5, "X"), GetBit("x") returns 5.
            foreach (string text in this.formats)
            {
                if (String.Compare(text, format, true) == 0)
                {
                    return this.bits[num];
                }
                num++;
            }
            return -1;
        }

        /// <summary>
        /// Expects day, month and year in that order, separated by '.' or '-'. Returns whole days
        /// from now, which is negative for past dates.
        /// </summary>
        private static int DaysUntil(string date)
        {
            try
            {
                string[] array = date.Split(new char[]
                {
                    '.',
                    '-'
                });
                int d = Convert.ToInt32(array[0]);
                int m = Convert.ToInt32(array[1]);
                int y = Convert.ToInt32(array[2]);
                DateTime value = new DateTime(y, m, d);
                TimeSpan value2 = value.Subtract(DateTime.Now);
                // Convert.ToInt32 rounds TotalDays to the nearest integer, so 2.6 days gives 3 and
                // -1.2 gives -1.
                return Convert.ToInt32(value2.TotalDays);
            }
            catch
            {
                // Bad text, fewer than three parts or an impossible date all give -1, the same
                // value as a date about one day past.
                return -1;
            }
        }

        /// <summary>
        /// Reads the license type and expiration date for a licensed product.
        /// </summary>
        /// <param name="licBit">Which bit</param>
        /// <returns>True if unlocked.</returns>
        public bool CheckLicense(int licBit)
        {
            try
            {
                this.licenseType = LicensingManager.ReturnLicType(licBit.ToString());
                // A negative type is stored but ends the check early. expirationDate,
                // daysRemaining and hasTimeLeft keep their earlier values.
                if (this.licenseType < 0)
                {
                    return false;
                }
                this.expirationDate = LicensingManager.ReturnExpirationDate(licBit.ToString());
                this.daysRemaining = LicensingManager.DaysUntil(this.expirationDate);
                // 0 days left, an expiry today, still counts as time left. -1 from a parse failure
                // counts as none.
                this.hasTimeLeft = (this.daysRemaining > -1);
                // Types 0, 1 and 3 pass. Type 2, evaluation over, fails even though the expiration
                // fields were updated.
                return this.licenseType == 0 || this.licenseType == 1 || this.licenseType == 3;
            }
            catch (Exception)
            {
                LicensingManager.ShowLicenseError(1005);
                return false;
            }
        }

        /// <summary>
        /// Checks whether an add-on feature is enabled; always true.
        /// </summary>
        /// <param name="licBit"></param>
        /// <param name="featureName">AddOnFeatureName</param>
        /// <returns></returns>
        public bool IsFeatureEnabled(int licBit, string featureName)
        {
            try
            {
                // Returns true for every licBit and featureName. Neither argument is read.
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Reflects the last successful CheckLicense and reads -1 before any check.
        /// </summary>
        public int DaysRemaining
        {
            get
            {
                return this.daysRemaining;
            }
        }

        public bool HasTimeLeft
        {
            get
            {
                return this.hasTimeLeft;
            }
        }

        /// <summary>
        /// Like IsLicensed and IsEvaluation, this reads the type cached by the last CheckLicense.
        /// </summary>
        public bool IsEvaluationOver
        {
            get
            {
                return this.licenseType == 2;
            }
        }

        public bool IsLicensed
        {
            get
            {
                return this.licenseType == 1;
            }
        }

        public bool IsEvaluation
        {
            get
            {
                return this.licenseType == 0;
            }
        }
    }
}
