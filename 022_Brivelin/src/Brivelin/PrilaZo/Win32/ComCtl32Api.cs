/*
 * Exposes two ComCtl32.dll exports through P/Invoke: DllGetVersion fills a DLLVERSIONINFO, and
 * ImageList_Add is wrapped so callers get a success flag.
 */
using System;
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32
{
	public sealed class ComCtl32Api
	{
		// STRUCT DLLVERSIONINFO 
		public struct DLLVERSIONINFO
		{
			/// <summary>
			/// Callers set this to Marshal.SizeOf of the structure before calling DllGetVersion.
			/// </summary>
			public int cbSize; 
			public int dwMajorVersion; 
			public int dwMinorVersion; 
			public int dwBuildNumber; 
			public int dwPlatformID; 
		}

		// WINAPI  DllGetVersion(DLLVERSIONINFO* )
		[DllImport("ComCtl32.dll", EntryPoint="DllGetVersion")]
		public static extern int DllGetVersion( ref DLLVERSIONINFO lpdvi );

		// WINAPI  ImageList_Add(HIMAGELIST himl, HBITMAP hbmImage, HBITMAP hbmMask)
		[DllImport("ComCtl32.dll", EntryPoint="ImageList_Add")]
		private static extern int ImageList_AddNative(IntPtr hImageList, IntPtr hBitmap, IntPtr hMask);

		public static bool ImageList_Add(IntPtr hImageList, IntPtr hBitmap, IntPtr hMask)
		{
			// The native call returns the new image's index, or -1 on failure, so any index,
			// including 0, maps to true.
			return ImageList_AddNative(hImageList, hBitmap, hMask) != -1;
		}

		private ComCtl32Api()	{}
	}
}
