using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

/// <summary>
/// Exception record and context pointers handed to __FrameUnwindFilter (two 32-bit words).
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 8)]
[NativeCppClass]
internal struct _EXCEPTION_POINTERS
{
}
