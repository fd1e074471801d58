/*
 * Gathers User32 P/Invoke declarations, the message, style and flag constants passed to them, and
 * the struct layouts they fill. The private constructor keeps the class from being instantiated,
 * so all of it is used statically: a caller picks a message constant, builds any struct, and
 * passes both to SendMessage, GetScrollInfo or another import.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32 {
	/// <summary>
	/// Summary description for User32.
	/// </summary>
	public sealed class User32Api {
		#region Constructors
		private User32Api() {}
		#endregion
		
		#region DLGC values
		/// <summary>
		/// Flags a control returns for WM_GETDLGCODE, combined with bitwise OR.
		/// </summary>
		public const int DLGC_WANTARROWS	= 0x0001;
		public const int DLGC_WANTTAB	= 0x0002;
		public const int DLGC_WANTALLKEYS	= 0x0004;
		/// <summary>
		/// Shares 0x0004 with DLGC_WANTALLKEYS, so a bit test cannot tell the two apart.
		/// </summary>
		public const int DLGC_WANTMESSAGE	= 0x0004;
		public const int DLGC_HASSETSEL	= 0x0008;
		public const int DLGC_DEFPUSHBUTTON	= 0x0010;
		public const int DLGC_UNDEFPUSHBUTTON = 0x0020;
		public const int DLGC_RADIOBUTTON	= 0x0040;
		public const int DLGC_WANTCHARS	= 0x0080;
		public const int DLGC_STATIC		= 0x0100;
		public const int DLGC_BUTTON		= 0x2000;
		#endregion
		
		#region EM values
		/// <summary>
		/// 0xB6; sent to an edit control with the horizontal character count in wParam and the
		/// vertical line count in lParam.
		/// </summary>
		public const int EM_LINESCROLL = 182;
		#endregion
		
		#region API structs

		/// <summary>
		/// Explicit offsets place the four 32-bit edges at 0, 4, 8 and 12 bytes, the Win32 RECT
		/// layout, which stores edges rather than a size.
		/// </summary>
		[StructLayout(LayoutKind.Explicit)]
		public struct RECT {
			[FieldOffset(0)]  public int Left;
			[FieldOffset(4)]  public int Top;
			[FieldOffset(8)]  public int Right;
			[FieldOffset(12)] public int Bottom;
			public RECT(int left, int top, int right, int bottom) { 
				Left = left;
				Top  = top;
				Right  = right; 
				Bottom = bottom;
			}
			
			public RECT(Rectangle rect) {
				Left	= rect.Left;
				Top		= rect.Top;
				Right	= rect.Right;
				Bottom	= rect.Bottom;
			}
			
			/// <summary>
			/// Width and height come from edge differences: Left 10 and Right 30 give width 20.
			/// </summary>
			public Rectangle ToRectangle() {
				return new Rectangle(Left, Top, Right - Left, Bottom - Top);
			}
		}
		
		/// <summary>
		/// Seven ints laid out in order; before GetScrollInfo, cbSize must hold the size, 28 bytes,
		/// and fMask the SIF_ flags naming the fields to fetch.
		/// </summary>
		public struct SCROLLINFO {
			public int	cbSize,
							fMask,
							nMin,
							nMax,
							nPage,
							nPos,
							nTrackPos;
		}

		public struct POINT {
			public int x, y;
		}

		/// <summary>
		/// Filled through the ref SendMessage overload with TVM_HITTEST: pt goes in as client
		/// coordinates, and TVHT_ flags and hItem come back.
		/// </summary>
		public struct TVHITTESTINFO {
			public POINT  pt;
			public int  flags;
			public IntPtr hItem;
		}

		public struct LVHITTESTINFO {
		    public POINT  pt;
			public int	  flags;
			public int	  iItem;
			public int	  iSubItem;
		}

		/// <summary>
		/// fIcon is marshalled as a 4-byte BOOL; the two bitmaps GetIconInfo creates belong to the
		/// caller, who must delete them.
		/// </summary>
		public struct ICONINFO {
			public bool fIcon;
			public int xHotspot;
			public int yHotspot;
			public IntPtr hbmMask;
			public IntPtr hbmColor;
		}
		
		#endregion
		
		#region API constants
		
		public const int WM_KEYDOWN = 0x0100;
		/// <summary>
		/// Written in decimal, these are 0x114 and 0x115, whose wParam low word carries an SB_
		/// request code.
		/// </summary>
		public const int WM_HSCROLL = 276;
		public const int WM_VSCROLL = 277;
		public const int WM_NCCALCSIZE = 0x83;

		public const int WM_USER     = 0x0400;
		/// <summary>
		/// Evaluates to 0x2000; Windows Forms adds it to a notification message when reflecting it
		/// back to the control that sent it.
		/// </summary>
		public const int WM_REFLECT  = WM_USER + 0x1C00;
		
		public const int WM_MOUSEMOVE  = 0x0200;
		public const int WM_LBUTTONDOWN = 0x0201;
		public const int WM_LBUTTONUP = 0x0202;
		public const int WM_LBUTTONDBLCLK = 0x0203; 
		public const int WM_RBUTTONDOWN = 0x0204;
		public const int WM_RBUTTONUP = 0x0205;
		public const int WM_RBUTTONDBLCLK = 0x0206; 

		public const int WM_DISPLAYCHANGE = 0x007E;

		public const int WM_NULL = 0;
		public const int WM_CREATE = 1;
		public const int WM_DESTROY = 2;
		/// <summary>
		/// Window style bits, not messages; they are tested in the value GetWindowLong returns for
		/// GWL_STYLE.
		/// </summary>
		public const int WS_HSCROLL = 0x100000;
		public const int WS_VSCROLL = 0x200000;
		
		public const int WM_CLOSE = 0x0010;
		public const int WM_QUIT = 0x0012;
		public const int WM_PAINT = 0xF;
		
		public const int WM_THEMECHANGED = 0x031A;
		
		public const int WM_DWMCOMPOSITIONCHANGED = 0x031E;

		public const int NULL = 0;
		public const int HWND_BROADCAST = 0xffff;
		public const int MK_CONTROL = 0x0008;
		
		public const int CS_VREDRAW = 0x1;
		public const int CS_HREDRAW = 0x2;
		public const int CS_OWNDC   = 0x20;
		
		/// <summary>
		/// These select the bar for ShowScrollBar and GetScrollInfo; SB_LINEUP and the codes after
		/// it reuse 0 to 3 as scroll requests, so a value's meaning depends on where it is passed.
		/// </summary>
		public const int SB_HORZ = 0;
		public const int SB_VERT = 1;
		public const int SB_CTL  = 2; 
		public const int SB_BOTH = 3;
		
		public const int SB_LINEUP = 0;
		public const int SB_LINEDOWN = 1;
		public const int SB_PAGEUP = 2;
		public const int SB_PAGEDOWN = 3;

		public const int SB_THUMBPOSITION = 4;
		/// <summary>
		/// With SB_THUMBTRACK and SB_THUMBPOSITION, the high word of wParam holds the thumb
		/// position.
		/// </summary>
		public const int SB_THUMBTRACK = 5;
		public const int SB_ENDSCROLL = 8;
		
		public const int SIF_RANGE = 0x1;
		public const int SIF_PAGE = 0x2;
		public const int SIF_POS = 0x4;
		public const int SIF_DISABLENOSCROLL = 0x8;
		public const int SIF_TRACKPOS = 0x10;
		/// <summary>
		/// 0x1F is the OR of all five SIF flags above, SIF_DISABLENOSCROLL included.
		/// </summary>
		public const int SIF_ALL = 0x1F;
		
		public const int SW_SCROLLCHILDREN = 0x0001;
		public const int SW_INVALIDATE = 0x0002;
		public const int SW_ERASE = 0x0004;
		public const int SW_SMOOTHSCROLL = 0x0010;

		public const int LVM_FIRST = 0x1000;
		/// <summary>
		/// 0x1036 and 0x1037; the setter takes the mask of LVS_EX_ bits to change in wParam and
		/// their new values in lParam.
		/// </summary>
		public const int LVM_SETEXTENDEDLISTVIEWSTYLE = (LVM_FIRST + 54);
		public const int LVM_GETEXTENDEDLISTVIEWSTYLE = (LVM_FIRST + 55);
		public const int LVS_EX_GRIDLINES = 0x00000001;
		public const int LVS_EX_SUBITEMIMAGES = 0x00000002;
		public const int LVS_EX_CHECKBOXES = 0x00000004;
		public const int LVS_EX_TRACKSELECT = 0x00000008;
		public const int LVS_EX_HEADERDRAGDROP = 0x00000010;
		public const int LVS_EX_FULLROWSELECT = 0x00000020;
		public const int LVS_EX_ONECLICKACTIVATE = 0x00000040;
		public const int LVS_EX_TWOCLICKACTIVATE = 0x00000080;
		public const int LVS_EX_FLATSB = 0x00000100;
		public const int LVS_EX_REGIONAL = 0x00000200;
		public const int LVS_EX_INFOTIP = 0x00000400;
		public const int LVS_EX_UNDERLINEHOT = 0x00000800;
		public const int LVS_EX_UNDERLINECOLD = 0x00001000;
		public const int LVS_EX_MULTIWORKAREAS = 0x00002000;
		public const int LVS_EX_LABELTIP = 0x00004000;
		public const int LVS_EX_BORDERSELECT = 0x00008000;
		public const int LVS_EX_DOUBLEBUFFER = 0x00010000;
		public const int LVS_EX_HIDELABELS = 0x00020000;
		public const int LVS_EX_SINGLEROW = 0x00040000;
		public const int LVS_EX_SNAPTOGRID = 0x00080000;
		public const int LVS_EX_SIMPLESELECT = 0x00100000;
		
		public const int TV_FIRST = 0x1100;
		public const int TVM_HITTEST = (TV_FIRST + 17);
		
		public const int TVHT_NOWHERE = 0x1;
		public const int TVHT_ONITEMICON = 0x2;
		public const int TVHT_ONITEMLABEL = 0x4;
		public const int TVHT_ONITEMSTATEICON = 0x40;
		/// <summary>
		/// 0x46, so a nonzero flags &amp; TVHT_ONITEM means the point is on the item's icon, label
		/// or state icon.
		/// </summary>
		public const int TVHT_ONITEM = 
			(TVHT_ONITEMICON | TVHT_ONITEMLABEL | TVHT_ONITEMSTATEICON);
		public const int TVHT_ONITEMINDENT = 0x8;
		public const int TVHT_ONITEMBUTTON = 0x10;
		public const int TVHT_ONITEMRIGHT = 0x20;
		public const int TVHT_ABOVE = 0x100;
		public const int TVHT_BELOW = 0x200;
		public const int TVHT_TORIGHT = 0x400;
		public const int TVHT_TOLEFT = 0x800;
		
		/// <summary>
		/// Index with which GetWindowLong and SetWindowLong read or replace the window style.
		/// </summary>
		public const int GWL_STYLE = (-16);
		#endregion
		
		#region API functions
		/// <summary>
		/// Retrieves the handle to the window that has the keyboard focus, if it is attached to the calling thread's message queue
		/// </summary>
		[DllImport("User32.dll",CharSet=CharSet.Auto)] 
		public static extern IntPtr GetFocus();

		/// <summary>
		/// Each device context GetDC returns must be given back through ReleaseDC with the same
		/// window handle.
		/// </summary>
		[DllImport ("User32.dll")]
		public static extern IntPtr GetDC (IntPtr hWnd);
		[DllImport ("User32.dll")]
		public static extern int ReleaseDC (IntPtr hWnd, IntPtr hDC);
		/// <summary>
		/// The overloads differ only in how wParam and lParam are marshalled; the caller picks the
		/// one matching the message's arguments.
		/// </summary>
		[DllImport ("User32.dll")]
		public static extern IntPtr SendMessage(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);
		[DllImport ("User32.dll")]
		public static extern int SendMessage(IntPtr hWnd, int Msg, int wParam, int lParam);
		
		[DllImport ("User32.dll", CharSet=CharSet.Auto)]
		public static extern int SendMessage(IntPtr hWnd, int Msg, int wParam, ref TVHITTESTINFO hti);
	    
		/// <summary>
		/// Queues the message and returns without waiting for it to be handled; nonzero means it
		/// was queued.
		/// </summary>
		[DllImport ("User32.dll")]
		public static extern int PostMessage(IntPtr hWnd, int Msg, int wParam, int lParam);
		/// <summary>
		/// Returns the same message id to every caller passing the same string, or 0 on failure.
		/// </summary>
		[DllImport ("User32.dll")]
		public static extern int RegisterWindowMessage(string lpString);
	    
		[DllImport ("User32.dll")]
		public static extern int ShowScrollBar (IntPtr hWnd, int wBar, int bShow);
		[DllImport ("User32.dll")]
		public static extern int GetWindowLong (IntPtr hwnd, int nIndex);
		[DllImport ("User32.dll")]
		public static extern int SetWindowLong (IntPtr hwnd, int nIndex, int dwNewLong);
		[DllImport ("User32.dll")]
		public static extern bool GetScrollInfo (IntPtr hWnd, int fnBar, ref User32Api.SCROLLINFO info);

		/// <summary>
		/// SetLastError lets Marshal.GetLastWin32Error report why a call that returned 0 failed.
		/// </summary>
		[DllImport ("User32.dll", SetLastError=true)] 
		public static extern int DestroyIcon(IntPtr hIcon);
		[DllImport("User32.dll")]
		public static extern bool GetIconInfo(IntPtr hIcon, out ICONINFO piconinfo);
		
		[DllImport ("User32.dll")] 
		public static extern IntPtr SetFocus(IntPtr hWnd);
		
		/// <summary>
		/// IntPtr.Zero for lpRect scrolls the whole client area, and for the last pointer arguments
		/// skips reporting the invalidated area.
		/// </summary>
		[DllImport ("User32.dll")]
		public static extern int ScrollWindowEx(IntPtr hWnd, int XAmount, int YAmount, IntPtr lpRect, IntPtr lpClipRect, IntPtr hRgnUpdate, IntPtr lpRectUpdate, int flags);
		
		[DllImport ("User32.dll")]
		public static extern bool MessageBeep(int uType);

		/// <summary>
		/// The system sounds MessageBeep plays.
		/// </summary>
		public enum MessageBeepType
		{
			MB_OK = 0x00,
			MB_ICONHAND = 0x10,
			MB_ICONQUESTION = 0x20,
			MB_ICONEXCLAMATION = 0x30,
			MB_ICONASTERISK = 0x40,
			SIMPLE_BEEP = -1
		}

		[DllImport ("User32.dll")]
		public static extern bool MessageBeep(MessageBeepType uType);

		#endregion
	}
}
