/*
 * Defines event-argument types that carry a list bar item, an item with the mouse button that
 * clicked it, or an item state to event handlers. Each value is set only by a constructor and
 * exposed read-only. The parameterless constructors fall back to a null item, the left button and
 * the Normal state.
 */
using System;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
	// Summary description for CyListBarItemEventArgs.
	public class CyListBarItemEventArgs : EventArgs
	{
		private CyListBarItem _OyListBarItem;
		/// <summary>
		/// The item stays null here, so handlers that read ListBarItem must allow for null.
		/// </summary>
		public CyListBarItemEventArgs() { _OyListBarItem = null; }
		public CyListBarItemEventArgs(CyListBarItem listBarItem) { _OyListBarItem = listBarItem; }
		public CyListBarItem ListBarItem { get { return _OyListBarItem;} }
	}

	// Summary description for CyListBarItemClickEventArgs.
	public class CyListBarItemClickEventArgs : EventArgs
	{
		private CyListBarItem _OyListBarItem;
		private MouseButtons _eButton;
		/// <summary>
		/// Without arguments there is no item, and the button is reported as Left.
		/// </summary>
		public CyListBarItemClickEventArgs() { _OyListBarItem = null; _eButton = MouseButtons.Left; }
		public CyListBarItemClickEventArgs(CyListBarItem listBarItem, MouseButtons button) { _OyListBarItem = listBarItem; _eButton = button; }
		public CyListBarItem ListBarItem { get { return _OyListBarItem;} }
		public MouseButtons Button { get { return _eButton;} }
	}

	// Summary description for ImageChangedEventArgs.
	public class ImageChangedEventArgs : EventArgs
	{
		private	ListBarItemState	_eState;
		/// <summary>
		/// Without an argument the reported state is Normal.
		/// </summary>
		public ImageChangedEventArgs() { _eState = ListBarItemState.Normal; }
		public ImageChangedEventArgs(ListBarItemState itemState) { _eState = itemState; }
		public ListBarItemState State { get { return _eState;} }
	}
}
