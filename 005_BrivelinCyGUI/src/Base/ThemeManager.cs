using System;
using System.Runtime.InteropServices;
using System.Drawing;
using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Provides methods to access theme APIs.
	/// </summary>
	public sealed class ThemeManager
	{
		public ThemeManager()
		{ }
		
		/// <summary>
		/// Determines if the application can be themed by querying comctl32.
		/// </summary>
		public bool IsAppThemed()
		{
			ComCtl32Api.DLLVERSIONINFO dllVer;
			
			try
			{
				dllVer = new ComCtl32Api.DLLVERSIONINFO();
				// DllGetVersion needs cbSize set to the struct size before the call, or it can
				// reject the struct.
				dllVer.cbSize = Marshal.SizeOf(typeof(ComCtl32Api.DLLVERSIONINFO));

				ComCtl32Api.DllGetVersion(ref dllVer);

				// Theming needs common controls version 6 or later; earlier versions always report
				// false.
				if (dllVer.dwMajorVersion >= 6)
				{
					return true;
				}
				else
				{
					return false;
				}
			}
			catch(Exception)
			{
				return false;
			}
		}
		
		/// <summary>
		/// Closes the theme data for the given control.
		/// </summary>
		public void ManagedCloseThemeData(IntPtr hwnd)
		{
			try
			{
				// Any return code or exception is ignored, so closing an unopened or already
				// closed handle is silent.
				int res = UxThemeApi.CloseThemeData(hwnd);
			}
			catch(Exception)
			{ }
		}

		/// <summary>
		/// Gets the theme handle for the given control.
		/// </summary>
		public IntPtr ManagedOpenThemeData(IntPtr hwnd, string classes)
		{
			try
			{
				return UxThemeApi.OpenThemeData(hwnd, classes);
			}
			catch(Exception)
			{
				// Callers must check for IntPtr.Zero before using the handle.
				return IntPtr.Zero;
			}
		}

		/// <summary>
		/// Returns the type of theme being used (caller should use index to members of an enum.
		/// </summary>
		public int ManagedGetWindowTheme(IntPtr hwnd)
		{
			try
			{
				return UxThemeApi.GetWindowTheme(hwnd);
			}
			catch(Exception)
			{
				// -1 marks failure, so callers must check for it before treating the result as an
				// enum index.
				return -1;
			}
		}

		/// <summary>
		/// Determines if a theme is active or not.
		/// </summary>
		public bool ManagedIsThemeActive()
		{
			try
			{
				return UxThemeApi.IsThemeActive();
			}
			catch(Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a ThemeColor from an opened theme.
		/// </summary>
		public Color ManagedGetThemeColor(IntPtr hTheme, int partID, int stateID, int propID)
		{
			int color = 0;
			
			try
			{
				// GetThemeColor writes a Win32 COLORREF; if it fails, color stays 0 and converts
				// to black rather than Color.Empty.
				UxThemeApi.GetThemeColor(hTheme, partID, stateID, propID, out color);
				return ColorTranslator.FromWin32(color);
			}
			catch(Exception)
			{
				return Color.Empty;
			}
		}
	}
}
