// Stand-in for the licence library: it reads no key file and registers nothing, so every check of a key file
// fails; its trial counter reports the first day of use. It makes and accepts no key.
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
        public string DaysUsed { get { return "1"; } }

        /// <summary>No key file is accepted.</summary>
        public bool ReadKeyFile(string fileName, bool silent) { ErrCode = sevLockError.sevErrKeyFile; return false; }

        /// <summary>Unregistered: no user data.</summary>
        public string UserData(sevLockUserData field) { return ""; }

        /// <summary>The serial number of the volume: none is known here.</summary>
        public int VolumeID(string drive) { return 0; }
    }
}

namespace sev.Lock { }
