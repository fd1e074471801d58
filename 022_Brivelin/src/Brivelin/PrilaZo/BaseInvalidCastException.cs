using System;
using System.Reflection;

namespace Brivelin.PrilaZo
{
	/// <summary>
	/// The exception that is thrown for invalid casting or explicit conversion.
	/// </summary>
	public class BaseInvalidCastException : BaseException
	{
		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidCastException"/> class.
		/// </summary>
		public BaseInvalidCastException( )
				: this( string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidCastException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public BaseInvalidCastException( string message )
				: this( message, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidCastException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="inner">The exception that is the cause of the current exception, or a null reference (<b>Nothing</b> in Visual Basic) 
		///	if no inner exception is specified.</param>
		public BaseInvalidCastException( string message, Exception inner )
				: this( message, inner, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseInvalidCastException"/> class.
		/// </summary>
		internal BaseInvalidCastException( string message, Exception inner,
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
