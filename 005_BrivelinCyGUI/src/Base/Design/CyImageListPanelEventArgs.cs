using System;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// The event arguments for the <see cref="CyImageListPanel"/> events.
	/// </summary>
	public class CyImageListPanelEventArgs : EventArgs
	{
		#region " Member Variables "

		/// <summary>
		/// The currently selected item.
		/// </summary>
		private int				_selectedItem;

		#endregion

		#region " Constructors "

		/// <summary>
		/// The default constructor.
		/// </summary>
		/// <param name="selectedItem">The currently selected item.</param>
		public CyImageListPanelEventArgs( int selectedItem )
		{
			_selectedItem = selectedItem;
		}

		#endregion

		#region " Methods "
		/// <summary>
		/// The currently selected item.
		/// </summary>
		public int SelectedItem
		{
			get
			{
				return( _selectedItem );
			}
			set
			{
				// Assigning the current value leaves the field untouched. Nothing else is raised
				// or notified either way.
				if( _selectedItem == value )
				{
					return;
				}
				
				_selectedItem = value;
			}
		}

		#endregion
	}
}
