using System.Reflection;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The exception thrown when a parameter is unexpectedly null.
	/// </summary>
	public class BaseArgumentNullException : BaseArgumentException
	{
		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentNullException"/> class.
		/// </summary>
		public BaseArgumentNullException( )
				: this( string.Empty, string.Empty, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentNullException"/> class with the name of the parameter that
		///	caused the exception.
		/// </summary>
		/// <param name="paramName">The name of the parameter that caused the exception.</param>
		public BaseArgumentNullException( string paramName )
				: this( paramName, string.Empty, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentNullException"/> class with the
		/// name of the parameter that caused the exception and a informational message.
		/// </summary>
		/// <param name="paramName">The name of the parameter that caused the exception.</param>
		/// <param name="message">A message describing the exception.</param>
		public BaseArgumentNullException( string paramName, string message )
				: this( paramName, message, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentNullException"/> class.
		/// </summary>
		internal BaseArgumentNullException( string paramName, string message, Assembly callingAssembly, bool log )
				: base( message, paramName, null, callingAssembly, false )
		{
			// The base chain was given log=false, so the single log entry comes from here.
			if( log )
			{
				Logging.Log( null, this.Message, LoggingType.ExceptionThrown );
			}
		}

		#endregion
	}
}
