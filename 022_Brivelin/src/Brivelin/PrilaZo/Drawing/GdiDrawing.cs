using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Security;

namespace Brivelin.PrilaZo.Drawing
{
	/// <summary>
	/// Provides a wrapper around some GDI methods.
	/// </summary>
	[ SuppressUnmanagedCodeSecurity ]
	public sealed class GdiDrawing : IDisposable
	{
		/// <summary>
		/// The drawing operations below need a pen that describes how lines and shape edges are drawn.
		///
		/// From: http://msdn.microsoft.com/library/?url=/library/en-us/gdi/pen_2you.asp
		///
		/// "Pen Styles and Operations
		///  A pen specifies how lines and shape edges appear graphically. In particular, it specifies the
		///  line's style (such as solid, dashed, or dotted), the line width, and the line color. When an
		///  application uses a pen to draw shape edges (for example, rectangles or ellipses), it also
		///  specifies a style for the pen. By combining pen widths with dashed styles, you can produce
		///  shapes with wide, dashed edges and fill interiors of the shapes with special brushes to produce
		///  shapes that are mostly interior. This method gives you some freedom to create highly customized
		///  effects."
		///
		/// For more information about the pen width, see the following article:
		///
		/// From: http://msdn.microsoft.com/library/?url=/library/en-us/gdi/pen_8b18.asp
		///
		/// "Pen Width
		///  When you draw a line or shape edge with a pen, you specify its width. The most common values are
		///  0 and 1. A width of 0 means that a line drawn on a display appears one pixel wide, regardless of
		///  the scaling factor of the display context. A width of 1 indicates the line is 1 MM wide.
		///
		///  The width is the default setting for new pens."
		/// </summary>
		private enum PenItem
		{
			Solid = 0,
			Dash = 1,
			Dot = 2,
			DashDot = 3,
			DashDotDot = 4
		}

		/// <summary>
		/// Sets the current foreground mix mode.
		/// GDI uses the foreground mix mode to combine pens and interiors of filled objects with the colors already on the screen.
		/// The foreground mix mode defines how colors from the brush or pen and the colors in the existing image are to be combined.
		/// Return value:
		/// If the function succeeds, the return value specifies the previous mix mode. In case of an error, the return value is zero.
		/// </summary>
		/// <param name="hdc">
		/// Handle to the device context.
		/// </param>
		/// <param name="nDrawingMode">
		/// Specifies the foreground  mix mode (see msdn.microsoft.com/library/en-us/gdi/bitmaps_5ki3.asp).
		/// </param>
		/// <returns>
		/// The return value of the function specifies the previous mix mode.
		/// In case of an error, the return value is zero using 32bit and -1 using 16bit.
		/// </returns>
		[ DllImport( "gdi32.dll" ) ]
		private static extern int SetROP2( IntPtr hdc , int nDrawingMode );

		/// <summary>
		/// Creates a logical pen that has the specified style, width, and color.
		/// The pen can subsequently be selected into a device context and used to draw lines and curves.
		/// Return value:
		/// If the function succeeds, the return value is the handle to a logical pen.
		/// If the function fails, the return value is NULL.
		/// For more info: http://msdn.microsoft.com/library/default.asp?url=/library/en-us/gdi/pen_6got.asp
		/// </summary>
		/// <param name="nPenStyle">
		/// Specifies the pen style. (see msdn.microsoft.com/library/en-us/gdi/pen_8c2k.asp).
		/// </param>
		/// <param name="nPenWidth">
		/// Specifies the width of the pen. 
		/// </param>
		/// <param name="cPenColor">
		/// Specifies the type RGB, a packed color value in the form 0x00bbggrr.
		/// Use the RGB macro to convert three byte values (0-255) into a packed color value.
		/// The alpha value must be 0.
		/// </param>
		/// <returns>
		/// Returns a handle to the pen or NULL if an error occurs.
		/// </returns>
		[ DllImport( "gdi32.dll" ) ]
		private static extern IntPtr CreatePen( PenItem nPenStyle , int nPenWidth , int cPenColor );

		/// <summary>
		/// Deletes a logical pen, brush, font, bitmap, region, or palette,
		/// freeing all system resources associated with the object. After the object
		/// is deleted, the specified handle is no longer valid.
		/// For more info: http://msdn.microsoft.com/library/en-us/gdi/pen_82lu.asp
		/// </summary>
		/// <param name="hObject">
		/// Handle to a logical pen to be deleted.
		/// </param>
		/// <returns>
		/// True indicates success, false indicates failure.
		/// </returns>
		[ DllImport( "gdi32.dll" ) ]
		private static extern bool DeleteObject( IntPtr hObject );

		/// <summary>
		/// Selects an object into the specified device context (DC).
		/// The new object replaces the previous object of the same type.
		/// For more info: http://www-2.cs.cmu.edu/afs/cs.cmu.edu/academic/class/15213-f01/docs/gdi.pdf
		/// </summary>
		/// <param name="hDC">
		/// Handle to the device context.
		/// </param>
		/// <param name="hObject">
		/// Handle to the drawing object to be selected into the specified device context (DC).
		/// </param>
		/// <returns>
		/// If the selected object is not a region and the function succeeds, the return value is a handle of the object being replaced.
		/// <para>
		/// If the selected object is a region and the function succeeds, the return value is one of the following values:
		/// </para>
		/// <list type="table">
		///   <item>
		///     <term>SIMPLEREGION</term>
		///     <description>Region consists of a single rectangle.</description>
		///   </item>
		///   <item>
		///     <term>COMPLEXREGION</term>
		///     <description>Region consists of more than one rectangle.</description>
		///   </item>
		///   <item>
		///     <term>NULLREGION</term>
		///     <description>Region is empty.</description>
		///   </item>
		/// </list>
		/// <para>
		/// If an error occurs and the selected object is not a region, the return value is NULL.
		/// Otherwise, it is HGDI_ERROR.
		/// </para>
		/// </returns>
		[ DllImport( "gdi32.dll" ) ]
		private static extern IntPtr SelectObject( IntPtr hDC , IntPtr hObject );

		/// <summary>
		/// Draws a rectangle.
		/// The rectangle is outlined by using the current pen and filled by using the current brush.
		/// Important: Windows NT:  The figure is outlined using the current pen. The figure is filled using the current brush and polygon fill mode. The bounding rectangle is excluded from the fill. The current background color is used for the gaps in the pen, and the current background mix mode is used for the gaps in the brush pattern.
		///For more info: http://msdn.microsoft.com/library/?url=/library/en-us/gdi/linefill_3j43.asp
		/// </summary>
		/// <param name="hDC">
		/// Specifies the device context.
		/// </param>
		/// <param name="nUpperLeftX">
		/// Specifies the logical x-coordinate of the upper-left corner of the rectangle.
		/// </param>
		/// <param name="nUpperLeftY">
		/// Specifies the logical y-coordinate of the upper-left corner of the rectangle.
		/// </param>
		/// <param name="nBottomRightX">
		/// Specifies the logical x-coordinate of the lower-right corner of the rectangle.
		/// </param>
		/// <param name="nBottomRightY">
		/// Specifies the logical y-coordinate of the lower-right corner of the rectangle.
		/// </param>
		[ DllImport( "gdi32.dll" ) ]
		private static extern void Rectangle( IntPtr hDC , int nUpperLeftX , int nUpperLeftY , int nBottomRightX , int nBottomRightY );

		/// <summary>
		/// Draws an ellipse. The center of the ellipse is the center of the specified bounding rectangle. The ellipse is outlined by using the current pen and is filled by using the current brush.
		/// For more info:http://msdn.microsoft.com/library/?url=/library/en-us/gdi/linefill_6kli.asp
		/// </summary>
		/// <param name="hDC">
		/// Specifies the device context.
		/// </param>
		/// <param name="nUpperLeftX">
		/// Specifies the x-coordinate of the upper-left corner of the bounding rectangle
		/// </param>
		/// <param name="nUpperLeftY">
		/// Specifies the y-coordinate of the upper-left corner of the bounding rectangle
		/// </param>
		/// <param name="nBottomRightX">
		/// Specifies the x-coordinate of the lower-right corner of the bounding rectangle
		/// </param>
		/// <param name="nBottomRightY">
		/// Specifies the y-coordinate of the lower-right corner of the bounding rectangle
		/// </param>
		[ DllImport( "gdi32.dll" ) ]
		private static extern void Ellipse( IntPtr hDC , int nUpperLeftX , int nUpperLeftY , int nBottomRightX , int nBottomRightY );

		/// <summary>
		/// Draws an elliptical arc. Draws an arc of the ellipse.
		/// For more info: http://msdn.microsoft.com/library/?url=/library/en-us/gdi/lineline_6uwu.asp
		/// </summary>
		/// <param name="hDC">
		/// Specifies the device context in which the arc is to be drawn..
		/// </param>
		/// <param name="nUpperLeftX">
		/// Specifies the x-coordinate of the upper-left corner of the bounding rectangle
		/// </param>
		/// <param name="nUpperLeftY">
		/// Specifies the y-coordinate of the upper-left corner of the bounding rectangle
		/// </param>
		/// <param name="nBottomRightX">
		/// Specifies the x-coordinate of the lower-right corner of the bounding rectangle
		/// </param>
		/// <param name="nBottomRightY">
		/// Specifies the y-coordinate of the lower-right corner of the bounding rectangle
		/// </param>
		/// <param name="nStartPointX">
		/// Specifies the x-coordinate of the starting point of the arc (the point where the arc begins)
		/// </param>
		/// <param name="nStartPointY">
		/// Specifies the y-coordinate of the starting point of the arc (the point where the arc begins)
		/// </param>
		/// <param name="nEndPointX">
		/// Specifies the x-coordinate of the endpoint of the arc (the point where the arc ends)
		/// </param>
		/// <param name="nEndPointY">
		/// Specifies the y-coordinate of the endpoint of the arc (the point where the arc ends)
		/// </param>
		[ DllImport( "gdi32.dll" ) ]
		private static extern void Arc( IntPtr hDC , int nUpperLeftX , int nUpperLeftY , int nBottomRightX , int nBottomRightY , int nStartPointX , int nStartPointY , int nEndPointX , int nEndPointY );

		/// <summary>
		/// A more flexible way to get access to wrapped drawing objects.
		/// 
		/// Retrieves one of the predefined stock pens, brushes, palettes, or fonts.
		/// For more info: http://msdn.microsoft.com/library/?url=/library/en-us/gdi/winprint_84eg.asp
		/// </summary>
		/// <param name="nIndex">
		/// Specifies the type of stock pen, brush, palette, or font.
		/// </param>
		/// <returns>
		/// If the function succeeds, the return value is the handle of the requested logical object.
		/// If the function fails, the return value is NULL.
		/// </returns>
		[ DllImport( "gdi32.dll" ) ]
		private static extern IntPtr GetStockObject( int nIndex );

		/// <summary>
		/// Updates the current position to the specified point and optionally returns the previous position.
		/// </summary>
		/// <param name="hDC">
		/// Handle to the device context.
		/// </param>
		/// <param name="X">
		/// Specifies the logical x-coordinate of the new position.
		/// </param>
		/// <param name="Y">
		/// Specifies the logical y-coordinate of the new position.
		/// </param>
		/// <param name="lpPoint">
		/// Pointer to a POINT structure that receives the previous current position. Can be NULL.
		/// </param>
		/// <returns>
		/// If the function succeeds, the return value is true.
		/// </returns>
		[ DllImport( "gdi32.dll" ) ]
		private static extern bool MoveToEx( IntPtr hDC , int X , int Y , IntPtr lpPoint );

		/// <summary>
		/// Draws a line from the current position up to, but not including, the specified point.
		/// </summary>
		/// <param name="hdcDest">
		/// Device context handle
		/// </param>
		/// <param name="xDest">
		/// X end of line
		/// </param>
		/// <param name="yDest">
		/// Y end of line
		/// </param>
		/// <returns>
		/// If the function succeeds, the return value is true.
		/// </returns>
		[ DllImport( "gdi32.dll" ) ]
		private static extern bool LineTo( IntPtr hdcDest , int xDest , int yDest );

		/// <summary>
		/// These are the device context borrowed from graphics, the pen this class creates, and the
		/// pen that was selected before it. Dispose restores the previous pen so that the context
		/// is returned in its original state.
		/// </summary>
		private IntPtr hdc = IntPtr.Zero;
		private IntPtr graphicsPen = IntPtr.Zero;
		private IntPtr guestPen = IntPtr.Zero;
		/// <summary>
		/// The mix mode that was in effect before R2_COPYPEN was set; Dispose puts it back.
		/// </summary>
		private int prevDrawingMode = 0;
		private bool disposed = false;
		private System.Drawing.Graphics graphics;

		/// <summary>
		/// This mix mode draws the pen colour as it is, without combining it with the pixels
		/// already on the screen.
		/// </summary>
		private const int R2_COPYPEN = 13;

		// Standard black pen; width = 0 pixels; Windows 95/98/Me: ignores width value.
		private const int BLACK_PEN = 7;

		/// <summary>
		/// Initializes an instance of the GdiDrawing class and
		/// opens drawing on a window by retrieving a handle to the window's
		/// device context using pen width of 1 pixel, and color black as default.
		/// NOTE: Use with care. Do not draw after the Paint event.
		/// </summary>
		/// <param name="graphics">
		/// Specifies the device context to be used.
		/// </param>
		public GdiDrawing( Graphics graphics )
		{
			if ( graphics == null )
			{
				// The check comes before GetHdc, so nothing has been borrowed when it throws.
				throw ( new ArgumentNullException() );
			}
			this.graphics = graphics;
			// While the HDC is held, the Graphics object must not be used for drawing until
			// Dispose calls ReleaseHdc.
			hdc = graphics.GetHdc();
			// The colour 0 is black, because the packed value has all three channels at zero.
			graphicsPen = CreatePen( PenItem.Solid , 1 , 0 );
			prevDrawingMode = SetROP2( hdc , R2_COPYPEN );
			// The pen is selected after the mix mode is set; the handle that comes back is the
			// original pen, which Dispose selects again before deleting the pen this class
			// created.
			guestPen = SelectObject( hdc , graphicsPen );
		}

		/// <summary>
		/// Initializes an instance of the GdiDrawing class and
		/// opens drawing on a window by retrieving a handle to the window's
		/// device context using the given pen width and color RGB.
		/// NOTE: Use with care. Do not draw after the Paint event.
		/// </summary>
		/// <param name="graphics">
		/// Specifies the device context to be used.
		/// </param>
		/// <param name="penWidth">
		/// Specifies the width to be used for line and shape edge drawing.
		/// </param>
		/// <param name="penColorRGB">
		/// Specifies the color to be used for line and shape edge drawing.
		/// Use the GdiDrawing:RGB method to convert ints into a single RGB int
		/// </param>
		public GdiDrawing( Graphics graphics , int penWidth , int penColorRGB )
		{
			if ( graphics == null )
			{
				throw ( new ArgumentNullException() );
			}
			this.graphics = graphics;
			hdc = graphics.GetHdc();
			graphicsPen = CreatePen( PenItem.Solid , penWidth , penColorRGB );
			prevDrawingMode = SetROP2( hdc , R2_COPYPEN );
			guestPen = SelectObject( hdc , graphicsPen );
		}

		/// <summary>
		/// Converts RGB numbers to a numerical color int
		/// </summary>
		/// <param name="R">
		/// Red number: 0-255
		/// </param>
		/// <param name="G">
		/// Green number: 0-255
		/// </param>
		/// <param name="B">
		/// Blue number: 0-255
		/// </param>
		/// <returns>
		/// The packed color value.
		/// </returns>
		public static int RGB( int R , int G , int B )
		{
			// The value is packed as 0x00BBGGRR. For example, RGB(255,128,0) = 255 | 32768 | 0 =
			// 33023 (0x000080FF). Values above 255 spill into the next channel.
			return ( R | ( G << 8 ) | ( B << 16 ) );
		}

		/// <summary>
		/// Destructor
		/// </summary>
		~GdiDrawing()
		{
			// The finalizer passes false, so the Graphics object is not accessed from the
			// finalizer thread.
			Dispose( false );
		}

		/// <summary>
		/// Closes a drawing window by releasing its handle.
		/// </summary>
		/// <param name="disposing">
		/// True means this is being explicitly disposed, false means the object is being finalized.
		/// </param>
		private void Dispose( bool disposing )
		{
			// The restore order matters: the original pen is selected back before the created pen
			// is deleted, and both happen before the HDC is handed back to graphics.
			if ( !disposed )
			{
				// Restore the device context to its state before drawing began
				// When the destructor is called, the Graphics object is not touched.
				SetROP2( hdc , prevDrawingMode );
				IntPtr originalPen = SelectObject( hdc , guestPen );
				bool success = DeleteObject( graphicsPen );
				if ( disposing )
				{
					graphics.ReleaseHdc( hdc );
				}
				this.hdc = IntPtr.Zero;
				this.graphicsPen = IntPtr.Zero;
				this.guestPen = IntPtr.Zero;
				this.prevDrawingMode = 0;
			}
			// Setting this flag makes a second call, whether from Dispose or from the finalizer,
			// do nothing.
			disposed = true;
		}

		/// <summary>
		/// Restores the original device context state by releasing its handle.
		/// </summary>
		public void Dispose()
		{
			Dispose( true );
			// Suppressing finalization after an explicit Dispose stops the finalizer from running
			// the release a second time.
			GC.SuppressFinalize( this );
		}

		/// <summary>
		/// Draws a straight line from a start point to an end point.
		/// </summary>
		/// <param name="startPoint">
		/// Point object containing the starting point x and y.
		/// </param>
		/// <param name="endPoint">
		/// Point object containing the end point x and y.
		/// </param>
		public void DrawLine( Point startPoint , Point endPoint )
		{
			// MoveToEx sets the current position, and LineTo draws from it; the end pixel itself
			// is not drawn.
			bool success = MoveToEx( this.hdc , startPoint.X , startPoint.Y , IntPtr.Zero );
			//can't use the return values of MoveToEx, LineTo or Rectangle to check success because they frequently return false (0) even in normal operation.
			success = LineTo( this.hdc , endPoint.X , endPoint.Y );
		}

		/// <summary>
		/// Draws a straight line from a start point to an end point.
		/// </summary>
		/// <param name="startX">
		/// The X value of the starting point.
		/// </param>
		/// <param name="startY">
		/// The Y value of the starting point.
		/// </param>
		/// <param name="endX">
		/// The X value of the ending point.
		/// </param>
		/// <param name="endY">
		/// The Y value of the ending point.
		/// </param>
		public void DrawLine( int startX , int startY , int endX , int endY )
		{
			// The end pixel is excluded here too, so drawing to (10,0) colours x = 0 to 9.
			bool success = MoveToEx( this.hdc , startX , startY , IntPtr.Zero );
			//can't use the return values of MoveToEx, LineTo or Rectangle to check success because they frequently return false (0) even in normal operation.
			success = LineTo( this.hdc , endX , endY );
		}

		/// <summary>
		/// Draws a rectangle.
		/// The rectangle is outlined by using the current pen and filled by using the current brush.
		/// </summary>
		/// <param name="topLeft">
		/// Point object containing the top-left corner x and y.
		/// </param>
		/// <param name="bottomRight">
		/// Point object containing the bottom-right corner x and y.
		/// </param>
		public void DrawRectangle( Point topLeft , Point bottomRight )
		{
			// The shape is filled with whichever brush is currently selected in the borrowed
			// device context; this class does not choose a brush.
			Rectangle( hdc , topLeft.X , topLeft.Y , bottomRight.X , bottomRight.Y );
			//can't use the return values of MoveToEx, LineTo or Rectangle to check success because they frequently return false (0) even in normal operation.
		}

		/// <summary>
		/// Draws an arc from a start point to an end point within the boundry rectangle
		/// defined by the given top-left and bottom-right points.
		/// </summary>
		/// <param name="topLeft">
		/// Point object containing the top-left corner x and y.
		/// </param>
		/// <param name="bottomRight">
		/// Point object containing the bottom-right corner x and y.
		/// </param>
		/// <param name="startPoint">
		/// Point object containing the starting point x and y.
		/// </param>
		/// <param name="endPoint">
		/// Point object containing the end point x and y.
		/// </param>
		public void DrawArc( Point topLeft , Point bottomRight , Point startPoint , Point endPoint )
		{
			// The arc is drawn counterclockwise by default, from the radial through startPoint to
			// the radial through endPoint.
			Arc( hdc , topLeft.X , topLeft.Y , bottomRight.X , bottomRight.Y , startPoint.X , startPoint.Y , endPoint.X , endPoint.Y );
		}

		/// <summary>
		/// Draws an ellipse which is bounded by the rectangle defined by the given top-left and bottom-right points.
		/// </summary>
		/// <param name="topLeft">
		/// Point object containing the top-left corner x and y.
		/// </param>
		/// <param name="bottomRight">
		/// Point object containing the bottom-right corner x and y.
		/// </param>
		public void DrawEllipse( Point topLeft , Point bottomRight )
		{
			Ellipse( hdc , topLeft.X , topLeft.Y , bottomRight.X , bottomRight.Y );
		}
	}
}
