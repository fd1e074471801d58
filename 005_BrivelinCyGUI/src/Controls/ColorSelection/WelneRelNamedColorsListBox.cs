namespace Brivelin.CyGUI.Controls.ColorSelection
{
    /// <summary>
	/// Shows the color names in a listbox with their respective colors shown as well
	/// </summary>
	internal class WelneRelNamedColorsListBox :
		WelneRelColorListBox
	{
		private ColorSorting _SortOrder = ColorSorting.ByName;

		/// <summary>
		/// Fills in the items of the ColorListBox
		/// </summary>
		public WelneRelNamedColorsListBox()
		{
			this.SortOrder = ColorSorting.ByName;
		}

		public ColorSorting SortOrder
		{
			get 
			{
				return this._SortOrder;
			}
			set 
			{
				// Each change reloads all items in the new order and clears any selection.
				this._SortOrder = value;
				this.Items.Clear();
				this.Items.AddRange(WelneRelKnownColors.CustomColors(value));
				this.Invalidate();
			}
		}
	}
}
