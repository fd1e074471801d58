using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

using Brivelin.PrilaZo.Win32;

namespace Brivelin.PrilaZo.Drawing
{
	/// <summary>
	/// Wrapper class for ImageList objects.
	/// </summary>
	public sealed class ImageListUtils
	{
		/// <summary>
		/// Private constructor as specified by the CA1053 message from the Framework Design Guidelines Analysis.
		/// </summary>
		private ImageListUtils()
		{
		}

		/// <summary>
		/// Adds an icon to an ImageList.
		/// </summary>
		/// <param name="sourceIcon">
		/// The icon to add to the ImageList.
		/// </param>
		/// <param name="destinationImageList">
		/// The ImageList to add the image to.
		/// </param>
		public static void AddIcon( Icon sourceIcon , ImageList destinationImageList )
		{
			// ImageList scales or converts the icon to its own ImageSize and ColorDepth.
			destinationImageList.Images.Add( sourceIcon );
		}

		/// <summary>
		/// Adds an image to an ImageList.
		/// </summary>
		/// <param name="sourceImage">
		/// The image to add to the ImageList.
		/// </param>
		/// <param name="destinationImageList">
		/// The ImageList to add the image to.
		/// </param>
		public static void AddImage( Image sourceImage , ImageList destinationImageList )
		{
			// The cast throws if sourceImage is not a Bitmap, for example if it is a Metafile.
			Add( ( Bitmap )sourceImage , destinationImageList );
		}

		/// <summary>
		/// Adds an image of icon file to an ImageList.
		/// </summary>
		/// <param name="path">
		/// The path of the file to add.
		/// </param>
		/// <param name="destinationImageList">
		/// The ImageList to add the image to.
		/// </param>
		public static void AddFromFile( string path , ImageList destinationImageList )
		{
			Bitmap bitmap = new Bitmap( path );
			if ( bitmap != null )
			{
				// An .ico file is added as an Icon so that its mask transparency survives; other
				// formats go through the 32-bit DIB path.
				if ( bitmap.RawFormat.Guid == System.Drawing.Imaging.ImageFormat.Icon.Guid )
				{
					Icon icon = new Icon( path );
					destinationImageList.Images.Add( Icon.FromHandle( icon.Handle ) );
					icon.Dispose();
				}
				else
				{
					Add( bitmap , destinationImageList );
				}
				bitmap.Dispose();
			}
		}

		/// <summary>
		/// Adds an image of icon file embedded into the assembly and specified by GetManifestResourceStream to an ImageList.
		/// The resource names can be view by calling --- Assembly.GetExecutingAssembly().GetManifestResourceNames()
		/// </summary>
		/// <param name="resourceName">
		/// The name of the embedded resource to add.
		/// </param>
		/// <param name="destinationImageList">
		/// The ImageList to add the image to.
		/// </param>
		public static void AddEmbeddedResource( string resourceName , ImageList destinationImageList )
		{
			Bitmap bitmap = new Bitmap( Assembly.GetExecutingAssembly().GetManifestResourceStream( resourceName ) );
			if ( bitmap != null )
			{
				if ( bitmap.RawFormat.Guid == System.Drawing.Imaging.ImageFormat.Icon.Guid )
				{
					// The resource stream is opened a second time, because the Bitmap constructor
					// above has already consumed the first stream.
					Icon icon = new Icon( Assembly.GetExecutingAssembly().GetManifestResourceStream( resourceName ) );
					destinationImageList.Images.Add( Icon.FromHandle( icon.Handle ) );
					icon.Dispose();
				}
				else
				{
					AddImage( bitmap , destinationImageList );
				}
				bitmap.Dispose();
			}
		}

		/// <summary>
		/// Adds a bitmap to an ImageList.
		/// </summary>
		/// <param name="sourceBitmap">
		/// The bitmap to add to the ImageList.
		/// </param>
		/// <param name="destinationImageList">
		/// The ImageList to add the image to.
		/// </param>
		private static void Add( Bitmap sourceBitmap , ImageList destinationImageList )
		{
			// The bitmap is resized to the list's ImageSize because the native ImageList_Add
			// expects every image to match it.
			if ( sourceBitmap.Size != destinationImageList.ImageSize )
			{
				sourceBitmap = new Bitmap( sourceBitmap , destinationImageList.ImageSize.Width , destinationImageList.ImageSize.Height );
			}
			IntPtr ptrBits;
			Gdi32Api.BITMAPINFO bmi;
			// 40 is the size of BITMAPINFOHEADER. A positive height makes a bottom-up DIB, with
			// the first row stored at the bottom.
			bmi.biSize = 40;
			bmi.biBitCount = 32;
			bmi.biPlanes = 1;
			bmi.biWidth = sourceBitmap.Width;
			bmi.biHeight = sourceBitmap.Height;
			// uncompressed
			bmi.biCompression = 0;
			bmi.biSizeImage = 0;
			bmi.biXPelsPerMeter = 0;
			bmi.biYPelsPerMeter = 0;
			bmi.biClrUsed = 0;
			bmi.biClrImportant = 0;
			bmi.colors = 0;
			// Flipping vertically turns the top-down GDI+ rows into the bottom-up order of the
			// DIB. When no resize happened, the caller's bitmap is flipped in place.
			sourceBitmap.RotateFlip( System.Drawing.RotateFlipType.Rotate180FlipX );
			IntPtr bmpPointer = Gdi32Api.CreateDIBSection( new IntPtr( 0 ) , ref bmi , 0 , out ptrBits , new IntPtr( 0 ) , 0 );
			System.Drawing.Imaging.BitmapData bmData = sourceBitmap.LockBits( new Rectangle( 0 , 0 , sourceBitmap.Width , sourceBitmap.Height ) , System.Drawing.Imaging.ImageLockMode.ReadOnly , System.Drawing.Imaging.PixelFormat.Format32bppArgb );
			// Both buffers are 32 bits per pixel with no padding, so Height*Stride bytes fit
			// exactly. For example, 16x16 gives 16*64 = 1024 bytes.
			Kernel32Api.RtlMoveMemory( ptrBits , bmData.Scan0 , sourceBitmap.Height * bmData.Stride );
			sourceBitmap.UnlockBits( bmData );
			// No mask handle is passed, so transparency comes only from the alpha channel of the
			// DIB.
			bool retVal = ComCtl32Api.ImageList_Add( destinationImageList.Handle , bmpPointer , new IntPtr( 0 ) );
		}
	}
}
