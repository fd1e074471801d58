/*
 * P/Invoke declarations for kernel32.dll, with the constants and sequential structs that those
 * calls take; the class holds no state, and its private constructor leaves only the static members
 * usable. A typical sequence is CreateNamedPipe and then ConnectNamedPipe on the server side, and
 * CreateFile with OPEN_EXISTING on the client side. Critical sections need
 * InitializeCriticalSection before EnterCriticalSection and LeaveCriticalSection. Activation
 * contexts run CreateActCtx, then ActivateActCtx, then DeactivateActCtx with the returned cookie.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;

namespace Brivelin.PrilaZo.Win32
{
	/// <summary>
	/// kernel32.dll declarations: named pipes, memory copy, critical sections and activation
	/// contexts.
	/// </summary>
	public sealed class Kernel32Api
	{
		/// <summary>
		/// GENERIC_WRITE fits the dwDesiredAccess argument of CreateFile, and OPEN_EXISTING fits
		/// dwCreationDisposition.
		/// </summary>
		public const uint GENERIC_WRITE = 0x40000000;
		public const uint OPEN_EXISTING = 3;
		/// <summary>
		/// Passed as nMaxInstances of CreateNamedPipe, this lets the pipe have as many instances as
		/// the system allows.
		/// </summary>
		public const uint PIPE_UNLIMITED_INSTANCES = 255;
		/// <summary>
		/// This flag makes CreateActCtx read lpAssemblyDirectory.
		/// </summary>
		public const uint ACTCTX_FLAG_ASSEMBLY_DIRECTORY_VALID = 0x004;

		/// <summary>
		/// The fields follow the native order, and the struct is passed by ref, so the native calls
		/// read and write the caller's own instance.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct CRITICAL_SECTION
		{
			public IntPtr DebugInfo;
			public int LockCount;
			public int RecursionCount;
			public IntPtr OwningThread;
			public IntPtr LockSemaphore;
			public UIntPtr SpinCount;
		}

		/// <summary>
		/// Set cbSize to Marshal.SizeOf of this struct before calling CreateActCtx.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
		public struct ACTCTX
		{
			public int cbSize;
			public uint dwFlags;
			public string lpSource;
			public ushort wProcessorArchitecture;
			public ushort wLangId;
			public string lpAssemblyDirectory;
			public string lpResourceName;
			public string lpApplicationName;
			public IntPtr hModule;
		}

		/// <summary>
		/// With SetLastError, Marshal.GetLastWin32Error gives the failure code; disposing the
		/// SafeFileHandle closes the handle.
		/// </summary>
		[DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
		public static extern SafeFileHandle CreateNamedPipe(string lpName, uint dwOpenMode, uint dwPipeMode, uint nMaxInstances, uint nOutBufferSize, uint nInBufferSize, uint nDefaultTimeOut, IntPtr lpSecurityAttributes);

		[DllImport("kernel32.dll", SetLastError = true)]
		public static extern int ConnectNamedPipe(SafeFileHandle hNamedPipe, IntPtr lpOverlapped);

		[DllImport("kernel32.dll", SetLastError = true)]
		public static extern int DisconnectNamedPipe(SafeFileHandle hNamedPipe);

		[DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
		public static extern SafeFileHandle CreateFile(string lpFileName, uint dwDesiredAccess, uint dwShareMode, IntPtr lpSecurityAttributes, uint dwCreationDisposition, uint dwFlagsAndAttributes, IntPtr hTemplateFile);

		/// <summary>
		/// Copies size bytes from src to dest; overlapping ranges are allowed.
		/// </summary>
		[DllImport("kernel32.dll")]
		public static extern void RtlMoveMemory(IntPtr dest, IntPtr src, int size);

		[DllImport("kernel32.dll")]
		public static extern void InitializeCriticalSection(ref CRITICAL_SECTION lpCriticalSection);

		[DllImport("kernel32.dll")]
		public static extern void EnterCriticalSection(ref CRITICAL_SECTION lpCriticalSection);

		[DllImport("kernel32.dll")]
		public static extern void LeaveCriticalSection(ref CRITICAL_SECTION lpCriticalSection);

		[DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
		public static extern IntPtr CreateActCtx(ref ACTCTX actctx);

		/// <summary>
		/// The cookie written here is the one DeactivateActCtx needs.
		/// </summary>
		[DllImport("kernel32.dll", SetLastError = true)]
		public static extern bool ActivateActCtx(IntPtr hActCtx, ref IntPtr lpCookie);

		[DllImport("kernel32.dll", SetLastError = true)]
		public static extern bool DeactivateActCtx(int dwFlags, IntPtr lpCookie);

		private Kernel32Api() {}
	}
}
