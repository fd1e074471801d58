namespace Brivelin.CyGUI.Controls
{
	using System;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Drawing;

	/// <summary>
	/// The TextDataChangedEventArgs provides access to the text style.
	/// </summary>
	public class TextDataChangedEventArgs : EventArgs
	{
		#region Constructors
		/// <summary>
		/// Initializes a new TextDataChangedEventArgs object.
		/// </summary>
		/// <param name="textData">Text style</param>
		internal TextDataChangedEventArgs( TextData textData )
		{
			// The text style is stored as given, without validation; null is accepted.
			this.textData = textData;
		}
		#endregion // Constructors

		#region Properties
		/// <summary>
		/// Gets the created text style.
		/// </summary>
		public TextData TextData
		{
			get
			{
				// Returns the same instance passed to the constructor.
				return this.textData;
			}
		}
		#endregion // Properties

		#region Fields
		/// <summary>
		/// Text style.
		/// </summary>
		private TextData textData;
		#endregion // Fields
	}
}
