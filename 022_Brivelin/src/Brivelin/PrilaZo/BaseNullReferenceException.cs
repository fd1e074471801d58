using System;
using System.Reflection;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The exception that is thrown when there is an attempt
	///	to dereference a null object reference.
	/// </summary>
	public class BaseNullReferenceException : BaseException
	{
		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNullReferenceException"/> class.
		/// </summary>
		public BaseNullReferenceException( )
				: this( string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNullReferenceException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public BaseNullReferenceException( string message )
				: this( message, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNullReferenceException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="inner">The exception that is the cause of the current exception, or a null reference (<b>Nothing</b> in Visual Basic) 
		///	if no inner exception is specified.</param>
		public BaseNullReferenceException( string message, Exception inner )
				: this( message, inner, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNullReferenceException"/> class.
		/// </summary>
		internal BaseNullReferenceException( string message, Exception inner,
			Assembly callingAssembly, bool log )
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
