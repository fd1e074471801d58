using System;
using System.Reflection;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The exception that is thrown when an invoked method is not supported.
	/// </summary>
	public class BaseNotSupportedException : BaseException
	{
		/// <summary>The message for a change of a read-only collection.</summary>
		public const string ReadOnly = "The collection is read-only.";

		/// <summary>The message for an item already in a collection that takes each item once.</summary>
		public const string ParameterDuplicated = "The item is already in the collection.";

		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNotSupportedException"/> class.
		/// </summary>
		public BaseNotSupportedException( )
				: this( string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNotSupportedException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public BaseNotSupportedException( string message )
				: this( message, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNotSupportedException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="inner">The exception that is the cause of the current exception, or a null reference (<b>Nothing</b> in Visual Basic) 
		///	if no inner exception is specified.</param>
		public BaseNotSupportedException( string message, Exception inner )
				: this( message, inner, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseNotSupportedException"/> class.
		/// </summary>
		internal BaseNotSupportedException( string message, Exception inner, Assembly callingAssembly, bool log )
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
