namespace Brivelin.CyGUI.Controls.ColorSelection
{
	using System;
	using System.Drawing;

	/// <summary>
	/// The ColorChangedEventArgs carries the color that is selected now.
	/// </summary>
	public class ColorChangedEventArgs : EventArgs
	{
		#region Constructors
		/// <summary>
		/// Initializes a new ColorChangedEventArgs object.
		/// </summary>
		/// <param name="currentColor">The selected color; Color.Empty when nothing is selected.</param>
		public ColorChangedEventArgs( Color currentColor )
		{
			this.currentColor = currentColor;
		}
		#endregion // Constructors

		#region Properties
		/// <summary>
		/// Gets the selected color.
		/// </summary>
		public Color CurrentColor
		{
			get
			{
				return this.currentColor;
			}
		}
		#endregion // Properties

		#region Fields
		private Color currentColor;
		#endregion // Fields
	}
}
