using System;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.PrilaZo.Win32;

namespace Brivelin.PrilaZo.Drawing
{
	/// <summary>
	/// Wrapper class for image windows on the screen.
	/// </summary>
	public sealed class WindowUtils
	{
		/// <summary>
		/// Private constructor as specified by the CA1053 message from the Framework Design Guidelines Analysis.
		/// </summary>
		private WindowUtils()
		{
		}

		/// <summary>
		/// Gets a screen capture using at screen pixel resolution using the default screen device context.
		/// </summary>
		/// <returns>
		/// An image which represents the screen bitmap
		/// </returns>
		public static Bitmap CaptureScreen()
		{
			// A null window handle gives the device context of the whole screen. The size is that
			// of the virtual screen, but the copy starts at (0,0), not at VirtualScreen.Left and
			// Top.
			return ( CaptureWindow( IntPtr.Zero , SystemInformation.VirtualScreen.Width , SystemInformation.VirtualScreen.Height ) );
		}

		/// <summary>
		/// Gets a window's screen capture using the specified pixel resolution.
		/// </summary>
		/// <param name="windowHandle">
		/// The window to return an image of. IntPtr.Zero allowed for desktop.
		/// </param>
		/// <param name="width">
		/// The width of the returned image.
		/// </param>
		/// <param name="height">
		/// The height of the returned image.
		/// </param>
		/// <returns>
		/// An image which represents the given window's bitmap
		/// </returns>
		public static Bitmap CaptureWindow( IntPtr windowHandle , int width , int height )
		{
			IntPtr windowDeviceContextToCapture = User32Api.GetDC( windowHandle );
			Bitmap windowBitmap = new Bitmap( width , height );
			Graphics windowGraphics = Graphics.FromImage( windowBitmap );
			IntPtr bitmapDeviceContext = windowGraphics.GetHdc();
			// SRCCOPY copies the source pixels unchanged. Areas outside the window's device
			// context come out as whatever the device returns.
			bool success = Gdi32Api.BitBlt( bitmapDeviceContext , 0 , 0 , windowBitmap.Width , windowBitmap.Height , windowDeviceContextToCapture , 0 , 0 , Gdi32Api.SRCCOPY );
			// The window DC is released by the same handle that acquired it, and the bitmap HDC is
			// released before the Graphics object is disposed.
			int releaseDC = User32Api.ReleaseDC( windowHandle , windowDeviceContextToCapture );
			windowGraphics.ReleaseHdc( bitmapDeviceContext );
			windowGraphics.Dispose();
			return ( windowBitmap );
		}
	}
}
