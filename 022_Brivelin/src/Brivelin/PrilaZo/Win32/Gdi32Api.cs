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

		/// <summary>
		/// Logical font description.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
		public struct LOGFONT
		{
			public int lfHeight;
			public int lfWidth;
			public int lfEscapement;
			public int lfOrientation;
			public int lfWeight;
			public byte lfItalic;
			public byte lfUnderline;
			public byte lfStrikeOut;
			public byte lfCharSet;
			public byte lfOutPrecision;
			public byte lfClipPrecision;
			public byte lfQuality;
			public byte lfPitchAndFamily;
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
			public string lfFaceName;
		}

		[DllImport("gdi32.dll", CharSet = CharSet.Auto)]
		public static extern IntPtr CreateFontIndirect(ref LOGFONT lplf);

		[DllImport("gdi32.dll")]
		public static extern bool BitBlt(IntPtr hdcDest, int nXDest, int nYDest, int nWidth, int nHeight, IntPtr hdcSrc, int nXSrc, int nYSrc, int dwRop);

		[DllImport("gdi32.dll")]
		public static extern IntPtr CreateDIBSection(IntPtr hdc, ref BITMAPINFO pbmi, uint iUsage, out IntPtr ppvBits, IntPtr hSection, uint dwOffset);

		[DllImport("gdi32.dll")]
		public static extern int StretchDIBits(IntPtr hdc, int xDest, int yDest, int destWidth, int destHeight, int xSrc, int ySrc, int srcWidth, int srcHeight, int[] bits, ref BITMAPINFO bmi, uint usage, int rop);

		/// <summary>
		/// Writes the text at x, y in the selected font (nonzero on success).
		/// </summary>
		[DllImport("gdi32.dll", CharSet = CharSet.Auto)]
		public static extern IntPtr TextOut(IntPtr hdc, int x, int y, string text, int length);

		/// <summary>
		/// Sets the text alignment flags of the device context; returns the previous ones.
		/// </summary>
		[DllImport("gdi32.dll")]
		public static extern int SetTextAlign(IntPtr hdc, int align);

		/// <summary>
		/// Deletes a pen, brush, font, bitmap, region or palette and frees its system resources
		/// (true on success).
		/// </summary>
		[DllImport("gdi32.dll")]
		public static extern bool DeleteObject(IntPtr hObject);

		private Gdi32Api() {}
	}
}
