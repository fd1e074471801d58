// Stand-in for the licence library (a licence server): it always refuses. It reads no key file and registers
// nothing, and it has no trial to give: asking for the days used fails as with no licence server, which the
// program's check treats as "no licence" (demo mode). It makes and accepts no key.
using System;

namespace sevSoft
{
    public class sevLock
    {
        public enum sevLockUserMode { sevULocal, sevUNetwork }
        public enum sevLockUserData { sevuUsername, sevuSerial, sevuModules, sevuUsercode, sevuCompany }
        public enum sevLockError { sevErrNone = 0, sevErrKeyFile = 3, sevErrNotRegistered = 5 }

        public sevLock(string productKey) { }
        public sevLockUserMode UserMode { get; set; }
        public string AppId { get; set; } = "";
        public bool Expired { get; set; }
        public sevLockError ErrCode { get; private set; } = sevLockError.sevErrNone;
        public bool IsRegistered { get { return false; } }
        /// <summary>No trial is available: the count cannot be had.</summary>
        public string DaysUsed { get { throw new InvalidOperationException("No licence server: no trial available."); } }

        /// <summary>No key file is accepted.</summary>
        public bool ReadKeyFile(string fileName, bool silent) { ErrCode = sevLockError.sevErrKeyFile; return false; }

        /// <summary>Unregistered: no user data.</summary>
        public string UserData(sevLockUserData field) { return ""; }

        /// <summary>The serial number of the volume: none is known here.</summary>
        public int VolumeID(string drive) { return 0; }
    }
}

namespace sev.Lock { }
