using System;
using System.Drawing;
using System.Runtime.InteropServices;

using Brivelin.PrilaZo.Win32;

namespace Brivelin.PrilaZo.Drawing
{
	/// <summary>
	/// Wrapper class for icons with with overlays on file based bitmaps.
	/// </summary>
	public sealed class IconUtils
	{
		/// <summary>
		/// The size of the file based bitmap to be returned by the function below.
		/// </summary>
		public enum IconSize
		{
			/// <summary>
			/// Small maps to the shell's small icon and Large to its large icon;
			/// IconToAlphaImageAndDestroy pads them to 24 and 48 pixels respectively.
			/// </summary>
			Small,
			Large
		}

		/// <summary>
		/// Private constructor as specified by the CA1053 message from the Framework Design Guidelines Analysis.
		/// </summary>
		private IconUtils()
		{
		}

		/// <summary>
		/// Gets an icon for the given path and size using default state attributes.
		/// Works perfectly with any valid local path.
		/// </summary>
		/// <param name="path">
		/// The path of the file to get an icon for.
		/// The path can be a local path or a network UNC path.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Icon GetFileIcon( string path , IconSize iconSize )
		{
			return ( GetFileIcon( path , iconSize , false , false , false ) );
		}

		/// <summary>
		/// Gets an icon for the given path and size using the given state attributes.
		/// </summary>
		/// <param name="path">
		/// The path of the file to get an icon for.
		/// The path can be a local path or a network UNC path.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <param name="selectedState">
		/// True to get the icon in normal selected mode, in the Windows Explorer.
		/// </param>
		/// <param name="openState">
		/// True to get the icon for the open state (for a folder)
		/// </param>
		/// <param name="linkOverlay">
		/// True to get a link icon overlay too.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Icon GetFileIcon( string path , IconSize iconSize , bool selectedState , bool openState , bool linkOverlay )
		{
			return ( ExtractIconAndDestroy( true , path , iconSize , selectedState , openState , linkOverlay ) );
		}

		/// <summary>
		/// Gets an image for the given path and size using default state attributes.
		/// Works perfectly with any valid local path.
		/// </summary>
		/// <param name="path">
		/// The path of the file to get an icon for.
		/// The path can be a local path or a network UNC path.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Image GetFileIconImage( string path , IconSize iconSize )
		{
			return ( GetFileIconImage( path , iconSize , false , false , false ) );
		}

		/// <summary>
		/// Gets an image for the given path and size using the given state attributes.
		/// </summary>
		/// <param name="path">
		/// The path of the file to get an icon for.
		/// The path can be a local path or a network UNC path.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <param name="selectedState">
		/// True to get the icon in normal selected mode, in the Windows Explorer.
		/// </param>
		/// <param name="openState">
		/// True to get the icon for the open state (for a folder)
		/// </param>
		/// <param name="linkOverlay">
		/// True to get a link icon overlay too.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Image GetFileIconImage( string path , IconSize iconSize , bool selectedState , bool openState , bool linkOverlay )
		{
			// The icon is first flattened to an alpha image and then padded onto a larger
			// transparent canvas.
			return ( IconToAlphaImageAndDestroy( ExtractIconAndDestroy( true , path , iconSize , selectedState , openState , linkOverlay ) , iconSize ) );
		}

		/// <summary>
		/// Gets an icon for the given file extension and size using default state attributes.
		/// Works perfectly with extensions that don't correspond to any file content.
		/// Returns the file type icon if a valid extension is passed.
		/// Note: An extension is just the end of a file path. It doesn't need to start with a period.
		/// </summary>
		/// <param name="extension">
		/// The extension to get the file type icon for.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Icon GetFileExtensionIcon( string extension , IconSize iconSize )
		{
			return ( GetFileExtensionIcon( extension , iconSize , false , false , false ) );
		}

		/// <summary>
		/// Gets an icon for the given file extension and size using the given state attributes.
		/// </summary>
		/// <param name="extension">
		/// The file extension to get an icon for.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <param name="selectedState">
		/// True to get the icon in normal selected mode, in the Windows Explorer.
		/// </param>
		/// <param name="openState">
		/// True to get the icon for the open state (for a folder)
		/// </param>
		/// <param name="linkOverlay">
		/// True to get a link icon overlay too.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Icon GetFileExtensionIcon( string extension , IconSize iconSize , bool selectedState , bool openState , bool linkOverlay )
		{
			// SHGetFileInfo needs a path-like string, so a leading period is added when it is
			// missing. For example, "txt" becomes ".txt", and ".txt" is passed unchanged.
			if ( extension.StartsWith( "." ) )
			{
				return ( ExtractIconAndDestroy( true , extension, iconSize , selectedState , openState , linkOverlay ) );
			}
			return ( ExtractIconAndDestroy( true , extension.Insert( 0 , "." ), iconSize , selectedState , openState , linkOverlay ) );
		}

		/// <summary>
		/// Gets a closed folder icon wityh the given size using default state attributes.
		/// </summary>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Icon GetFolderIcon( IconSize iconSize )
		{
			// A null path still yields the generic folder icon, because the directory attribute is
			// passed together with SHGFI_USEFILEATTRIBUTES.
			return ( GetFolderIcon( null , iconSize ) );
		}

		/// <summary>
		/// Gets an icon for the given path and size using default state attributes.
		/// </summary>
		/// <param name="path">
		/// Optionally specify a path to customize the folder icon.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Icon GetFolderIcon( string path , IconSize iconSize )
		{
			return ( GetFolderIcon( path , iconSize , false , false , false ) );
		}

		/// <summary>
		/// Gets an icon for the given path and size using the given state attributes.
		/// </summary>
		/// <param name="path">
		/// Optionally specify a path to customize the folder icon.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <param name="selectedState">
		/// True to get the icon in normal selected mode, in the Windows Explorer.
		/// </param>
		/// <param name="openState">
		/// True to get the icon for the open state (for a folder)
		/// </param>
		/// <param name="linkOverlay">
		/// True to get a link icon overlay too.
		/// </param>
		/// <returns>
		/// An icon object containing the icon of the requested size.
		/// </returns>
		public static Icon GetFolderIcon( string path , IconSize iconSize , bool selectedState , bool openState , bool linkOverlay )
		{
			return ( ExtractIconAndDestroy( false , path , iconSize , selectedState , openState , linkOverlay ) );
		}

		/// <summary>
		/// Gets a closed folder image wityh the given size using default attributes.
		/// </summary>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// An image containing the icon of the requested size.
		/// </returns>
		public static Image GetFolderIconImage( IconSize iconSize )
		{
			return ( GetFolderIconImage( null , iconSize ) );
		}

		/// <summary>
		/// Gets an image for the given path and size using default attributes.
		/// </summary>
		/// <param name="path">
		/// Optionally specify a path to customize the folder icon.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// An image containing the icon of the requested size.
		/// </returns>
		public static Image GetFolderIconImage( string path , IconSize iconSize )
		{
			return ( GetFolderIconImage( path , iconSize , false , false , false ) );
		}

		/// <summary>
		/// Gets an image for the given path and size using the given attributes.
		/// </summary>
		/// <param name="path">
		/// Optionally specify a path to customize the folder icon.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <param name="selectedState">
		/// True to get the icon in normal selected mode, in the Windows Explorer.
		/// </param>
		/// <param name="openState">
		/// True to get the icon for the open state (for a folder)
		/// </param>
		/// <param name="linkOverlay">
		/// True to get a link icon overlay too.
		/// </param>
		/// <returns>
		/// An image containing the icon of the requested size.
		/// </returns>
		public static Image GetFolderIconImage( string path , IconSize iconSize , bool selectedState , bool openState , bool linkOverlay )
		{
			return ( IconToAlphaImageAndDestroy( ExtractIconAndDestroy( false , path , iconSize , selectedState , openState , linkOverlay ) , iconSize ) );
		}

		/// <summary>
		/// Converts an icon to an alpha image by creating a
		/// 32bit alpha image based on the icon's contents.
		/// </summary>
		/// <param name="icon">
		/// The icon to convert.
		/// </param>
		/// <returns>
		/// The alpha icon.
		/// </returns>
		public static Image IconToAlphaBitmap( Icon icon )
		{
			User32Api.ICONINFO iconInfo=new User32Api.ICONINFO();
			bool success = User32Api.GetIconInfo( icon.Handle , out iconInfo );
			// FromHbitmap copies the colour bitmap, but it can drop the alpha channel, which is
			// why the 32-bit case below reads the raw bits instead.
			Bitmap colorBitmap = Bitmap.FromHbitmap( iconInfo.hbmColor );
			Gdi32Api.DeleteObject( iconInfo.hbmColor );
			Gdi32Api.DeleteObject( iconInfo.hbmMask );
			Bitmap bmp = null;
			if ( Image.GetPixelFormatSize( colorBitmap.PixelFormat ) == 32 )
			{
				System.Drawing.Imaging.BitmapData bmData;
				Rectangle rect=new Rectangle(0 , 0 , colorBitmap.Width , colorBitmap.Height);
				// The locked bits are wrapped as Format32bppArgb so that the alpha bytes are read
				// as alpha and not ignored.
				bmData = colorBitmap.LockBits( rect , System.Drawing.Imaging.ImageLockMode.ReadOnly , colorBitmap.PixelFormat );
				// The wrapping Bitmap uses the locked memory of colorBitmap, so it is copied
				// into bmp before UnlockBits.
				using ( Bitmap lockedBitmap = new Bitmap( bmData.Width , bmData.Height ,  bmData.Stride ,
				                  System.Drawing.Imaging.PixelFormat.Format32bppArgb , bmData.Scan0 ) )
				{
					bmp = new Bitmap( lockedBitmap );
				}
				colorBitmap.UnlockBits( bmData );
				bool containsAlpha=false;
				for ( int x = 0 ; x < bmp.Width ; x++ )
				{
					for ( int y = 0 ; y < bmp.Height ; y++ )
					{
						Color color = bmp.GetPixel( x , y );
						// Only partially transparent pixels count. An image whose alpha is
						// entirely 0 or entirely 255 falls back to ToBitmap, which applies the
						// icon mask.
						if ( ( color.A > 0 ) && ( color.A < 255 ) )
						{
							containsAlpha = true;
							break;
						}
					}
					if ( containsAlpha )
					{
						break;
					}
				}
				if ( !containsAlpha )
				{
					bmp.Dispose();
					bmp = icon.ToBitmap();
				}
			}
			else
			{
				// Icons with fewer than 32 bits per pixel have no alpha channel, so ToBitmap's
				// mask-based transparency is used instead.
				bmp = icon.ToBitmap();
			}
			colorBitmap.Dispose();
			return bmp;
		}

		/// <summary>
		/// Searches inside (PE) EXE, DLL etc. with index=-1 to see how many icons are present.
		/// </summary>
		/// <param name="path">
		/// Do a -1 index call to see how many icons are in this file.
		/// </param>
		/// <returns>
		/// The number of icons found.
		/// </returns>
		public static int ExtraxtIconCount( string path )
		{
			// Passing index -1 with null output arrays asks for the icon count only; no icons are
			// extracted.
			return ( Shell32Api.ExtractIconEx( path , -1 , null , null , 0 ) );
		}

		/// <summary>
		/// Extracts an icon from a (PE) EXE, DLL icon resource, file based images like icons, bitmaps, etc.
		/// </summary>
		/// <param name="path">
		/// The file path of the file which contains the icon to extract.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <param name="index">
		/// The sequential position id of the icon to extract within the file.
		/// The index is zero bases.
		/// </param>
		/// <returns>
		/// The extracted icon object with the exact pixel dimensions, or null if not found.
		/// </returns>
		public static Icon ExtractIcon( string path , IconSize iconSize , int index )
		{
			int iconCount = ExtraxtIconCount( path );
			// An index that is out of range falls back to the shell's icon for the file, so a
			// non-null icon is usually returned in that case.
			if ( ( index < 0 ) || ( index >= iconCount ) )
			{
				return ( GetFileIcon( path , iconSize ) );
			}
			IntPtr [] phIcon = new IntPtr[ 1 ];
			// ExtractIconEx fills the large-icon array (third argument) or the small-icon array
			// (fourth argument), so exactly one is passed depending on the size.
			if ( iconSize == IconSize.Small )
			{
				int iVal = Shell32Api.ExtractIconEx( path , index , null , phIcon , 1 );
			}
			else
			{
				int iVal = Shell32Api.ExtractIconEx( path , index , phIcon , null , 1 );
			}
			if ( phIcon[0] != IntPtr.Zero )
			{
				// Icon.FromHandle does not take ownership of the handle, so the icon is cloned and
				// the extracted HICON is destroyed here.
				Icon icon = ( Icon )Icon.FromHandle( phIcon[0] ).Clone();
				User32Api.DestroyIcon( phIcon[0] );
				return ( icon );
			}
			return ( null );
		}

		/// <summary>
		/// Gets an icon for the given file specification with the given attributes.
		/// </summary>
		/// <param name="file">
		/// True if this is a file, false if this is a folder.
		/// </param>
		/// <param name="path">
		/// The path of the file or a dot prefixed file extension to get an icon for.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <param name="selectedState">
		/// True to get the icon in normal selected mode, in the Windows Explorer.
		/// </param>
		/// <param name="openState">
		/// True to get the icon for the open state (for a folder)
		/// </param>
		/// <param name="linkOverlay">
		/// True to get a link icon overlay too.
		/// </param>
		/// <returns>
		/// An icon containing the icon retrieved.
		/// </returns>
		private static Icon ExtractIconAndDestroy( bool file , string path , IconSize iconSize , bool selectedState , bool openState , bool linkOverlay )
		{
			Shell32Api.SHFILEINFO shellFileInfo = new Shell32Api.SHFILEINFO();
			int uFlags = Shell32Api.SHGFI_ICON | Shell32Api.SHGFI_USEFILEATTRIBUTES;
			if ( selectedState )
			{
				uFlags |= Shell32Api.SHGFI_SELECTED;
			}
			if ( openState )
			{
				uFlags |= Shell32Api.SHGFI_OPENICON;
			}
			if ( linkOverlay )
			{
				uFlags |= Shell32Api.SHGFI_LINKOVERLAY;
			}
			if ( iconSize == IconSize.Small )
			{
				uFlags |= Shell32Api.SHGFI_SMALLICON;
			}
			else
			{
				uFlags |= Shell32Api.SHGFI_LARGEICON;
			}
			// FILE_ATTRIBUTE_NORMAL or FILE_ATTRIBUTE_DIRECTORY tells the shell whether to return
			// a file-type icon or a folder icon, without touching the disk.
			IntPtr dwRet = Shell32Api.SHGetFileInfo( path , ( file ? Shell32Api.FILE_ATTRIBUTE_NORMAL : Shell32Api.FILE_ATTRIBUTE_DIRECTORY ) , ref shellFileInfo , Marshal.SizeOf( shellFileInfo ) , uFlags );
			// The icon is cloned so that the returned Icon owns its own copy; this lets the
			// shell's handle be destroyed right away on the next line.
			Icon icon=( Icon )Icon.FromHandle( shellFileInfo.hIcon ).Clone();
			int iVal = User32Api.DestroyIcon( shellFileInfo.hIcon );
			return ( icon );
		}

		/// <summary>
		/// Converts an icon to an alpha image by drawing it centered
		/// on a transparent 32bppArgb image with a border around it.
		/// </summary>
		/// <param name="icon">
		/// The icon to convert.
		/// </param>
		/// <param name="iconSize">
		/// The size of the icon to retrieve given in the IconSize enumeration.
		/// </param>
		/// <returns>
		/// The alpha icon.
		/// </returns>
		private static Image IconToAlphaImageAndDestroy( Icon icon , IconSize iconSize )
		{
			Image iconImage = IconToAlphaBitmap( icon );
			Image iconOuterImage = null;
			if ( iconSize == IconSize.Small )
			{
				iconOuterImage = new Bitmap( 24 , 24 , System.Drawing.Imaging.PixelFormat.Format32bppArgb );
			}
			else
			{
				iconOuterImage = new Bitmap( 48 , 48 , System.Drawing.Imaging.PixelFormat.Format32bppArgb );
			}
			Graphics displayGraphics = Graphics.FromImage( iconOuterImage );
			if ( iconSize == IconSize.Small )
			{
				// The padding centres a 16-pixel icon in the 24-pixel canvas (4+16+4=24), and a
				// 32-pixel icon in the 48-pixel canvas (8+32+8=48).
				displayGraphics.DrawImage( iconImage , 4 , 4 );
			}
			else
			{
				displayGraphics.DrawImage( iconImage , 8 , 8 );
			}
			displayGraphics.Dispose();
			iconImage.Dispose();
			icon.Dispose();
			return ( iconOuterImage );
		}
	}
}
