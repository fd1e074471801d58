namespace Brivelin.CyGUI.Controls
{
	using System;

	/// <summary>
	/// The PenWidthChangedEventArgs carries the pen width before and after a change.
	/// </summary>
	public class PenWidthChangedEventArgs : EventArgs
	{
		#region Constructors
		/// <summary>
		/// Initializes a new PenWidthChangedEventArgs object.
		/// </summary>
		/// <param name="oldValue">Pen width before the change.</param>
		/// <param name="newValue">Pen width after the change.</param>
		public PenWidthChangedEventArgs( float oldValue, float newValue )
		{
			this.oldValue = oldValue;
			this.newValue = newValue;
		}
		#endregion // Constructors

		#region Properties
		/// <summary>
		/// Gets the pen width before the change.
		/// </summary>
		public float OldValue
		{
			get
			{
				return this.oldValue;
			}
		}

		/// <summary>
		/// Gets the pen width after the change.
		/// </summary>
		public float NewValue
		{
			get
			{
				return this.newValue;
			}
		}
		#endregion // Properties

		#region Fields
		private float oldValue;
		private float newValue;
		#endregion // Fields
	}
}
