using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using Brivelin.PrilaZo.Win32;

namespace Brivelin.CyGUI.Base
{
	// Summary: 
	//     Provides support for scrolling.
	//
	[System.ComponentModel.ToolboxItem(false)]
	public class CyScrollableControl : ScrollableControl
	{
		/// <summary>
		/// Indexed by the SB_* code in the low word of the scroll message wParam (SB_LINEUP 0 to
		/// SB_ENDSCROLL 8), so the order must match those codes.
		/// </summary>
		private static ScrollEventType[] scrollEventNameMap = new ScrollEventType[]
		{
			ScrollEventType.SmallDecrement,		// SB_LINEUP (up [left])
			ScrollEventType.SmallIncrement,		// SB_LINEDOWN (d [right])
			ScrollEventType.LargeDecrement,		// SB_PAGEUP (page up [left])
			ScrollEventType.LargeIncrement,		// SB_PAGEDOWN (page d [right])
			ScrollEventType.ThumbPosition,		// SB_THUMBPOSITION
			ScrollEventType.ThumbTrack,			// SB_THUMBTRACK
			ScrollEventType.First,				// SB_TOP (top [beginning])
			ScrollEventType.Last,				// SB_BOTTOM (bottom [end])
			ScrollEventType.EndScroll,			// SB_ENDSCROLL
		};

		// Summary:
		//     Occurs after the user has scrolled horizontally. This is only triggered
		//     when scrolling through the resources of the inbuilt scrollbars
		//
		[Browsable(true)]
		[Description("Indicates that the control has been scrolled horizontally.")]
		[Category("CyListBar")]
		public event CyScrollEventHandler HorizontalScroll;

		// Summary:
		//     Occurs after the user has scrolled vertically.  This is only triggered
		//     when scrolling through the resources of the inbuilt scrollbars
		//
		[Category("CyListBar")]
		[Browsable(true)]
		[Description("Indicates that the control has been scrolled vertically.")]
		public event CyScrollEventHandler VerticalScroll;

		public CyScrollableControl()
		{
		}

		protected override void WndProc(ref Message m)
		{
			// The base class handles the message first, so the scroll info read below already
			// holds the new position.
			base.WndProc(ref m);

			if (m.Msg == User32Api.WM_HSCROLL)
			{
				if (HorizontalScroll != null)
				{
					uint wParam = (uint)m.WParam.ToInt64();
					User32Api.SCROLLINFO info = new User32Api.SCROLLINFO();
					info.cbSize = (short)Marshal.SizeOf(info);
					// 31 sets all five SIF flags: range, page, position, track position and
					// DISABLENOSCROLL.
					info.fMask = 31;

					bool success = User32Api.GetScrollInfo(Handle, User32Api.SB_HORZ, ref info);

					// The low word is the SB_* code and the high word is the thumb position. For
					// example, 0x00320005 gives ThumbTrack at 50.
					HorizontalScroll(this, new CyScrollEventArgs(ScrollEventNameMap(wParam & 0xFFFF), (int)(wParam >> 16), info));
				}
			}
			else if (m.Msg == User32Api.WM_VSCROLL)
			{
				if (VerticalScroll != null)
				{
					uint wParam = (uint)m.WParam.ToInt64();
					User32Api.SCROLLINFO info = new User32Api.SCROLLINFO();
					info.cbSize = (short)Marshal.SizeOf(info);
					info.fMask = 31;

					bool success = User32Api.GetScrollInfo(this.Handle, User32Api.SB_VERT, ref info);
					
					VerticalScroll(this, new CyScrollEventArgs(ScrollEventNameMap(wParam & 0xFFFF), (int)(wParam >> 16), info));
				}
			}
		}

		private ScrollEventType ScrollEventNameMap(uint n)
		{
			// Codes past the table, such as 9 or higher, fall back to EndScroll instead of
			// throwing.
			if (n < scrollEventNameMap.Length) return scrollEventNameMap[n];
			return ScrollEventType.EndScroll;
		}
	}
}
