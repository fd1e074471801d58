using System;
using System.Runtime.InteropServices;

namespace A
{
    /// <summary>
    /// The rest of LicensingManager: the two LicClient32.dll calls Create and
    /// SetCallBackFunctions make, declared like the others in LicensingManager.cs. The entry
    /// names are written from the callers (the DLL's own names are not known); without the DLL
    /// every call throws and the manager refuses.
    /// </summary>
    internal partial class LicensingManager
    {
        [DllImport("LicClient32.dll", EntryPoint = "Init", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern void L(string product);

        [DllImport("LicClient32.dll", EntryPoint = "SetCallbacks", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.StdCall)]
        private static extern void L(bool enableEvents, bool enableUpdates, string vendorInfo, string userApp, string netInfo,
            LicensingManager.EventCallback eventCallback, LicensingManager.UpdateCallback updateCallback,
            LicensingManager.GracePeriodCallback gracePeriodCallback);
    }
}
