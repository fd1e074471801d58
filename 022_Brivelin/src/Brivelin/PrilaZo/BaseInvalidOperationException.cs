using System;
using System.Reflection;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The exception that is thrown when a method call is invalid for the object's current state.
	/// </summary>
	public class BaseInvalidOperationException : BaseException
	{
		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidOperationException"/> class.
		/// </summary>
		public BaseInvalidOperationException( )
				: this( string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidOperationException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public BaseInvalidOperationException( string message )
				: this( message, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidOperationException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="inner">The exception that is the cause of the current exception, or a null reference (<b>Nothing</b> in Visual Basic) 
		///	if no inner exception is specified.</param>
		public BaseInvalidOperationException( string message, Exception inner )
				: this( message, inner, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidOperationException"/> class.
		/// </summary>
		internal BaseInvalidOperationException( string message, Exception inner, Assembly callingAssembly, bool log )
				: base( message, inner, callingAssembly, false )
		{
			// Logged once here. The base was passed log=false and the level check in BaseException
			// does not apply.
			if( log )
			{
				Logging.Log( null, this.Message, LoggingType.ExceptionThrown );
			}
		}

		#endregion
	}
}
