using System;
using System.Text;
using System.Reflection;
using Runtime = System.Runtime.InteropServices;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The exception that is thrown when one of the arguments provided to a 
	///	method is not valid.
	/// </summary>
	/// <remarks>
	///	<para>
	/// When an exception is thrown, the runtime and some languages capture
	///	information about the environment at the point where the exception was
	///	thrown and store the information in various properties. For example,
	/// runtimes and languages set <see cref="StackTrace" />. Some also set
	///	other properties, such as <see cref="Exception.InnerException" />, 
	///	<see cref="Exception.HelpLink" />, or <see cref="Exception.Source" />.
	///	</para>
	/// <para>
	///	In addition, <paramref name="BaseException" /> members that you're
	///	overriding might themselves retrieve the value of some properties in 
	///	the exception handling code. For example, <see cref="Exception.Source"/> 
	///	may be accessed if you are providing custom logging of exception
	///	messages.
	/// </para>
	/// <para>
	///	If your implementation depends on any of these properties, we recommend 
	///	that you override the property instead of using a backing store.
	/// </para>
	/// </remarks>
	public class BaseArgumentException : BaseException
	{
		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentException"/> class.
		/// </summary>
		public BaseArgumentException( )
				: this( string.Empty, string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentException"/>
		///	class with a specified error message.
		/// </summary>
		/// <param name="message">A message that describes the error.</param>
		public BaseArgumentException( string message )
				: this( message, string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentException"/> class with a specified error
		///	message and the exception that is the cause of this exception.
		/// </summary>
		/// <param name="message">The error message that explains the reason for the exception.</param>
		/// <param name="inner">
		///	The exception that is the cause of the current exception, or a null reference 
		///	(<b>Nothing</b> in Visual Basic) if no inner exception is specified.
		///	</param>	
		public BaseArgumentException( string message, Exception inner )
				: this( message, string.Empty, inner, Assembly.GetCallingAssembly( ), true ) { }

			
		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentException"/>
		///	class with a specified error message and the name of the parameter 
		///	that causes this exception.
		/// </summary>
		/// <param name="message">A message that describes the error.</param>
		/// <param name="paramName">The name of the parameter that caused the exception.</param>
		public BaseArgumentException( string message, string paramName )
				: this( message, paramName, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentException"/>
		///	class with a specified error message and the name of the parameter that 
		///	causes this exception.
		/// </summary>
		/// <param name="message">A message that describes the error.</param>
		/// <param name="paramName">The name of the parameter that caused the exception.</param>
		/// <param name="inner">
		///	The exception that is the cause of the current exception, or a null reference 
		///	(<b>Nothing</b> in Visual Basic) if no inner exception is specified.
		///	</param>	
		public BaseArgumentException( string message, string paramName, Exception inner )
				: this( message, paramName, inner, Assembly.GetCallingAssembly( ), true ) { }

			
		/// <summary>
		///	Initializes a new instance of the <see cref="BaseArgumentException"/> class.
		/// </summary>
		internal BaseArgumentException( string message, string paramName, Exception inner,
			Assembly callingAssembly, bool log )
				: base( message, inner, callingAssembly, false )
		{		
			// Stored after the base has been built, but before logging, so the logged Message
			// includes the parameter name.
			this.paramName = paramName;

			// The base was passed log=false, so the entry is written only here, once, after this
			// type's fields are set. This path logs whatever the logging level is.
			if( log )
			{
				// Message is the full report from ToString, including the parameter-name line.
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
			// The base report already ends in a newline, so the parameter line follows directly on
			// its own line.
			StringBuilder strBuilder = new StringBuilder( base.ToString( ) );
			// A null or empty name still yields the label, with nothing after it.
			strBuilder.AppendFormat( "Parameter Name: {0}{1}", ParamName, Environment.NewLine );
  
			return strBuilder.ToString( );
		}

		#endregion

		#region Public Instance Properties

		/// <summary>
		/// Gets the name of the parameter that causes this exception.
		/// </summary>
		/// <value>The name of the parameter that causes this exception.</value>
		public string ParamName
		{
			get { return this.paramName; }
		}

		#endregion

		private string paramName;
	
	}
}
