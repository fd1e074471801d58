/*
 * Declares uxtheme imports for visual-style drawing. A handle from OpenThemeData, given a window
 * and a class list, feeds GetThemeColor and DrawThemeBackground and is then released with
 * CloseThemeData. GetThemeColor's out int is a COLORREF in 0x00BBGGRR order.
 */
using System;
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32 {
	/// <summary>
	/// Summary description for UxTheme.
	/// </summary>
	public sealed class UxThemeApi	{
		#region Constructors
		private UxThemeApi() {}
		#endregion
		
		#region API functions
		[DllImport("uxtheme.dll")]
		public static extern void GetThemeColor(IntPtr hTheme, int partID, int stateID, int propID, out int color);
		[DllImport("uxtheme.dll", CharSet=CharSet.Unicode)]
		public static extern IntPtr OpenThemeData(IntPtr hwnd, string classes);
		[DllImport("uxtheme.dll")]
		public static extern int CloseThemeData(IntPtr hTheme);
		[DllImport("uxtheme.dll")]
		public static extern int GetWindowTheme(IntPtr hWnd);
		[DllImport("uxtheme.dll")]
		public static extern bool IsThemeActive();
		
		[DllImport("uxtheme.dll")]
		public static extern void DrawThemeBackground(IntPtr hTheme, IntPtr hDC, int partId, int stateId, ref User32Api.RECT rect, ref User32Api.RECT clipRect);
		
		[DllImport("uxtheme.dll", CharSet=CharSet.Unicode)]
		public static extern int SetWindowTheme(IntPtr hWnd, string pszSubAppName, string pszSubIdList);
		#endregion
		
	}
}
