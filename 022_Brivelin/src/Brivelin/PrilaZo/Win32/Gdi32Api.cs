using System;
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32
{
	/// <summary>
	/// gdi32.dll declarations: bitmap copies and DIB sections.
	/// </summary>
	public sealed class Gdi32Api
	{
		public const int SRCCOPY = 0x00CC0020;

		/// <summary>
		/// BITMAPINFOHEADER followed by one colour entry.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct BITMAPINFO
		{
			public int biSize;
			public int biWidth;
			public int biHeight;
			public short biPlanes;
			public short biBitCount;
			public int biCompression;
			public int biSizeImage;
			public int biXPelsPerMeter;
			public int biYPelsPerMeter;
			public int biClrUsed;
			public int biClrImportant;
			public int colors;
		}

		[DllImport("gdi32.dll")]
		public static extern bool BitBlt(IntPtr hdcDest, int nXDest, int nYDest, int nWidth, int nHeight, IntPtr hdcSrc, int nXSrc, int nYSrc, int dwRop);

		[DllImport("gdi32.dll")]
		public static extern IntPtr CreateDIBSection(IntPtr hdc, ref BITMAPINFO pbmi, uint iUsage, out IntPtr ppvBits, IntPtr hSection, uint dwOffset);

		[DllImport("gdi32.dll")]
		public static extern int StretchDIBits(IntPtr hdc, int xDest, int yDest, int destWidth, int destHeight, int xSrc, int ySrc, int srcWidth, int srcHeight, int[] bits, ref BITMAPINFO bmi, uint usage, int rop);

		private Gdi32Api() {}
	}
}
