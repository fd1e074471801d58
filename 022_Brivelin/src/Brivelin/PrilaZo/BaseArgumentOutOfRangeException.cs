using System;
using System.Text;
using System.Reflection;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The exception that is thrown when the value of an argument is outside the allowable range of values as 
	///	defined by the invoked method.
	/// </summary>
	public class BaseArgumentOutOfRangeException : BaseArgumentException
	{
		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentOutOfRangeException"/> class.
		/// </summary>
		public BaseArgumentOutOfRangeException( )
				: this( string.Empty, null, string.Empty, Assembly.GetCallingAssembly( ), true ) { }
		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentOutOfRangeException"/> class.
		/// </summary>
		/// <param name="paramName">The name of the parameter that causes this exception.</param>
		public BaseArgumentOutOfRangeException( string paramName )
				: this( paramName, null, string.Empty, Assembly.GetCallingAssembly( ), true ) { }
		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentOutOfRangeException"/> class.
		/// </summary>
		/// <param name="paramName">The name of the parameter that causes this exception.</param>
		/// <param name="message">A message describing the exception.</param>
		public BaseArgumentOutOfRangeException( string paramName, string message )
				: this( paramName, null, message, Assembly.GetCallingAssembly( ), true ) { }
		/// <summary>
		///	 Initializes a new instance of the <see cref="BaseArgumentOutOfRangeException"/> class.
		/// </summary>
		/// <param name="paramName">The name of the parameter that causes this exception.</param>
		/// <param name="actualValue">The value of the argument that causes this exception.</param>
		/// <param name="message">A message describing the exception.</param>
		public BaseArgumentOutOfRangeException( string paramName, object actualValue, string message )
				: this( paramName, actualValue, message, Assembly.GetCallingAssembly( ), true ) { }
		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentOutOfRangeException"/> class.
		/// </summary>
		internal BaseArgumentOutOfRangeException( string paramName, object actualValue, string message, Assembly callingAssembly, bool log )
				: base( message, paramName, null, callingAssembly, false )
		{
			// Set before logging so that ToString, and therefore the logged Message, can show it.
			this.actualValue = actualValue;

			// Logged once here, because every base constructor in the chain received log=false.
			if( log )
			{
				Logging.Log( null, this.Message, LoggingType.ExceptionThrown );
			}
		}

		#endregion

		#region Public Overriden Instance Methods

		/// <summary>
		/// Returns a string representation of this exception.
		/// </summary>
		/// <returns>A string representation of this exception.</returns>
		public override string ToString( )
		{
			StringBuilder strBuilder = new StringBuilder( base.ToString( ) );
			// Puts a blank line between the inherited report and the value line.
			strBuilder.Append( Environment.NewLine );
			// The value line is omitted entirely when no value was supplied. Null is
			// indistinguishable from "not given".
			if( ActualValue != null )
			{
				// Uses the value's own ToString, so its text is whatever that type formats.
				strBuilder.AppendFormat( "Actual Value: {0}{1}", ActualValue.ToString( ), Environment.NewLine );
			}
			return strBuilder.ToString( );
		}

		#endregion

		#region Public Instance Properties

		/// <summary>
		///	Gets the actual value of the argument that causes
		///	this exception. In other words, it is the value which is out
		///	of range as defined by the method that this exception is thrown from.
		/// </summary>
		/// <value>The value of the argument that causes this exception.</value>
		public object ActualValue
		{
			get { return this.actualValue; }
		}

		#endregion

		private object actualValue;
	
	}
}
