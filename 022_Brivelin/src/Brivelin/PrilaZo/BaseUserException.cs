using System;
using System.Text;
using System.Reflection;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The base exception class to be used for user generated exceptions.
	/// </summary>
	public class BaseUserException : BaseException
	{
		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseUserException"/> class.
		/// </summary>
		public BaseUserException( )
				: this( string.Empty, string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseUserException"/>
		///	class with a specified error message.
		/// </summary>
		/// <param name="message">A message that describes the error.</param>
		public BaseUserException( string message )
				: this( message, string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseUserException"/> class with a specified error
		///	message and the exception that is the cause of this exception.
		/// </summary>
		/// <param name="message">The error message that explains the reason for the exception.</param>
		/// <param name="inner">
		///	The exception that is the cause of the current exception, or a null reference 
		///	(<b>Nothing</b> in Visual Basic) if no inner exception is specified.
		///	</param>
		public BaseUserException( string message, Exception inner )
				: this( message, string.Empty, inner, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseUserException"/>
		///	class with a specified error message and a localized error message.
		/// </summary>
		/// <param name="message">A message that describes the error.</param>
		/// <param name="localizedUserMessage">A localized message that describes the error.</param>
		public BaseUserException( string message, string localizedUserMessage )
				: this( message, localizedUserMessage, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseUserException"/>
		///	class with a specified error message, a localized error message and the
		///	exception that is the cause of this exception.
		/// </summary>
		/// <param name="message">A message that describes the error.</param>
		/// <param name="localizedUserMessage">A localized message that describes the error.</param>
		/// <param name="inner">
		///	The exception that is the cause of the current exception, or a null reference 
		///	(<b>Nothing</b> in Visual Basic) if no inner exception is specified.
		///	</param>
		public BaseUserException( string message, string localizedUserMessage,
			Exception inner )
				: base( message, inner )
		{
			// Public path through BaseException(message, inner). Assembly details stay empty and
			// nothing is logged.
			this.localizedUserMessage = localizedUserMessage;
		}

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseUserException"/> class.
		/// </summary>
		internal BaseUserException( string message, string localizedUserMessage, Exception inner, 
			Assembly callingAssembly, bool log )
				: base( message, inner, callingAssembly, false )
		{
			// Assigned before logging so the logged Message carries the localized text.
			this.localizedUserMessage = localizedUserMessage;

			// The base was passed log=false, so this is the only log entry for this path.
			if( log )
			{
				Logging.Log( null, this.Message, LoggingType.ExceptionThrown );
			}
		}

		#endregion

		#region Public Overriden Methods

		/// <summary>
		/// Returns a string representation of this exception.
		/// </summary>
		/// <returns>A string representation of this exception.</returns>
		public override string ToString( )
		{
			StringBuilder strBuilder = new StringBuilder( base.ToString( ) );
			// Appended after the base report. A null localized message still prints the label.
			StringBuilder strBuilder1 = strBuilder.AppendFormat( "Localized User Message: {0}{1}", this.LocalizedUserMessage, Environment.NewLine );
			return strBuilder.ToString( );
		}

		#endregion

		#region Members
		
		/// <summary>
		/// Gets the localized message that is displayed to the user when this exception is thrown.
		/// </summary>
		/// <value>The localized message that is displayed to the user when this exception is thrown.</value>
		public string LocalizedUserMessage
		{
			get { return this.localizedUserMessage; }
		}

		/// <summary>
		///	The localized message that is displayed to the user when this exception is thrown.
		/// </summary>
		private readonly string localizedUserMessage;

		#endregion
	}
}
