using System;
using System.Runtime.InteropServices;

namespace A
{
    /// <summary>
    /// The rest of LedDevice: the key calls ReadLevels makes, declared into the same Enkysl.dll
    /// as LedControl and UpdateMemoryPackage. The entry names are written from the callers (the
    /// DLL's own names are not known); without the DLL every call throws and ReadLevels refuses.
    /// </summary>
    internal partial class LedDevice
    {
        /// <summary>Finds a key and fills in its port, address, access mask, password size and name.</summary>
        [DllImport(LibraryName, EntryPoint = "SLFindDevice")]
        static extern int L(uint port, uint index, ref DeviceInfo info, ref uint count, byte flags);

        /// <summary>Opens the key found by the call above; the handle comes back in handle.</summary>
        [DllImport(LibraryName, EntryPoint = "SLOpenDevice")]
        static extern int L(ref uint handle, uint address, uint accessMask, uint passwordSize, uint name, byte access, byte flags);

        /// <summary>Authorizes with the pin; retries comes back with the attempts left.</summary>
        [DllImport(LibraryName, EntryPoint = "SLAuthorize")]
        static extern int L(uint handle, byte[] pin, byte mode, ref int retries);

        /// <summary>Reads the position of a licence bit.</summary>
        [DllImport(LibraryName, EntryPoint = "SLReadLevel")]
        static extern int M(uint handle, uint bit, ref uint position);

        /// <summary>Reads the flags and expiry of a licence bit.</summary>
        [DllImport(LibraryName, EntryPoint = "SLReadLevelInfo")]
        static extern int M(uint handle, uint bit, ref KeyLevel level);

        /// <summary>Reads length bytes of the key's memory from address into buffer.</summary>
        [DllImport(LibraryName, EntryPoint = "SLReadMemory")]
        static extern int M(uint handle, uint address, byte[] buffer, uint length);
    }
}
