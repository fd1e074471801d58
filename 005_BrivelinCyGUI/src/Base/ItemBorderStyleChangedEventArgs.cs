using System;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Event args containing border style data.
	/// </summary>
	public class ItemBorderStyleChangedEventArgs : EventArgs
	{
		/// <summary>
		/// Fixed at construction and read-only afterwards, so handlers cannot alter it for later
		/// handlers.
		/// </summary>
		private ListBarItemState _state;

		/// <summary>
		/// Returns a new instance of the <see cref="ItemBorderStyleChangedEventArgs"/> class.
		/// </summary>
		public ItemBorderStyleChangedEventArgs()
		{
			// With no argument the change is reported for the normal state's border style.
			_state = ListBarItemState.Normal;
		}

		/// <summary>
		/// Returns a new instance of the <see cref="ItemBorderStyleChangedEventArgs"/> class.
		/// </summary>
		/// <param name="state"><see cref="ListBarItemState"/></param>
		public ItemBorderStyleChangedEventArgs(ListBarItemState state)
		{
			// Stored unchecked; any value of the enum type passes through.
			_state = state;
		}

		/// <summary>
		/// <see cref="ListBarItemState"/>
		/// </summary>
		public ListBarItemState State
		{
			get
			{
				return _state;
			}
		}
	}
}
