namespace Brivelin.CyGUI.Controls
{
	using System;
	using Brivelin.CyGUI.Drawing;

	/// <summary>
	/// The TextVariableInsertEventArgs provides access to the text variable to insert.
	/// </summary>
	public class TextVariableInsertEventArgs : EventArgs
	{
		#region Constructors
		/// <summary>
		/// Initializes a new TextVariableInsertEventArgs object.
		/// </summary>
		/// <param name="textVariable">Text variable</param>
		public TextVariableInsertEventArgs( TextVariable textVariable )
		{
			// The variable is stored as given; null is accepted.
			this.textVariable = textVariable;
		}
		#endregion // Constructors

		#region Properties
		/// <summary>
		/// Gets the text variable to insert.
		/// </summary>
		public TextVariable TextVariable
		{
			get
			{
				// Returns the same instance passed to the constructor.
				return this.textVariable;
			}
		}
		#endregion // Properties

		#region Fields
		/// <summary>
		/// Text variable.
		/// </summary>
		private TextVariable textVariable;
		#endregion // Fields
	}
}
