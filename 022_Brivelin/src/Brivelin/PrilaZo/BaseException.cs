using System;
using System.Reflection;
using System.Text;
using IO = System.IO;

namespace Brivelin.PrilaZo
{
	/// <summary>
	///	The base class for all exceptions thrown by Brivelin.CyUtil.
	/// </summary>
	public class BaseException : Exception
	{
		/// <summary>
		/// These fields stay null when the public (message, inner) constructor is used, because
		/// Initialize is not called there. They then print as empty.
		/// </summary>
		private string callingAssemblyFileName;
		private string lastModifiedTime;
		private string callingAssemblyVersion;
		private string fullName;
		private string assemblyFullName;
		private string assemblyFileName;

		#region Constructors

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseException"/> class.
		/// </summary>
		public BaseException( )
				: this( string.Empty, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public BaseException( string message )
				: this( message, null, Assembly.GetCallingAssembly( ), true ) { }

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="inner">The exception that is the cause of the current exception, or a null reference (<b>Nothing</b> in Visual Basic) 
		///	if no inner exception is specified.</param>
		public BaseException( string message, Exception inner )
				: base( message, inner )
		{
		}

		/// <summary>
		///	Initializes a new instance of the <see cref="BaseException"/> class.
		/// </summary>
		internal BaseException( string message, Exception inner, Assembly callingAssembly, bool log )
				: base( message, inner )
		{
			// Runs before logging, because the logged Message is built from the fields set here.
			this.Initialize( callingAssembly );

			if( log )
			{
				// Only the BaseException-level log honours this check; the subclasses log through
				// their own constructors without it.
				if( GlobalConfig.LoggingLevel != LoggingLevelType.Verbose )
				{
					Logging.Log( null, this.Message, LoggingType.ExceptionThrown );
				}
			}
		}

		#endregion

		#region Public Overriden Methods

		/// <summary>
		///	Gets a message that describes the current exception.
		/// </summary>
		/// <returns>The error message that explains the reason for the exception, or an empty string("").</returns>
		/// <remarks>
		///	<para>
		///	The exception message describes the current exception. For caller 
		///	understanding the exception, the message should inform that caller of the error's cause and suggest
		///	a potential resolution. For localization, the message should be derived from
		///	the Exception class and retrieved from a managed resource file. For more
		///	information about localizing exception messages, see the Capturing
		///	Exception Information section of Exceptions and Exception Handling.
		///	</para>
		/// <para>
		///	When an exception is caused by another exception, you should access the
		///	inner exception property to obtain the inner message. Do not append the
		///	message from the inner exception to the message of the current exception.
		/// </para>
		/// </remarks>
		public sealed override string Message
		{
			// Message always returns the full ToString report, so any subclass ToString override
			// also changes Message and what gets logged.
			get
			{
				return this.ToString( );
			}
		}

		/// <summary>
		/// Returns a string representation of this exception.
		/// </summary>
		/// <returns>A string representation of this exception.</returns>
		public override string ToString( )
		{
			StringBuilder strBuilder = new StringBuilder( );
			// The timestamp is taken each time the report is formatted, not when the exception was
			// thrown, so two reads can differ.
			StringBuilder strBuilder1 = strBuilder.AppendFormat( "Date Time: {0}{1}", DateTime.Now, Environment.NewLine );
			StringBuilder strBuilder2 = strBuilder.AppendFormat( "Exception Type: {0}{1}", GetType( ), Environment.NewLine );
			StringBuilder strBuilder4 = strBuilder.AppendFormat( "Calling Assembly Full Name: {0}{1}", this.fullName, Environment.NewLine );
			strBuilder.AppendFormat( "Calling Assembly Version: {0}{1}", this.callingAssemblyVersion, Environment.NewLine );
			StringBuilder strBuilder3 = strBuilder.AppendFormat( "Calling Assembly Last Modified: {0}{1}", this.lastModifiedTime, Environment.NewLine );
			StringBuilder strBuilder5 = strBuilder.AppendFormat( "Calling Assembly Filename: {0}{1}", this.callingAssemblyFileName, Environment.NewLine );
			strBuilder.AppendFormat( "Assembly Full Name: {0}{1}", this.assemblyFullName, Environment.NewLine );
			strBuilder.AppendFormat( "Assembly Filename: {0}{1}", this.assemblyFileName, Environment.NewLine );
			// base.Message is Exception's raw message. Using this.Message here would recurse into
			// ToString forever.
			StringBuilder strBuilder9 = strBuilder.AppendFormat( "Message: {0}{1}", base.Message, Environment.NewLine );
			return strBuilder.ToString( );
		}
    
		#endregion

		#region Protected Instance Methods

		/// <summary>
		///	Initializes the private members of this exception.
		/// </summary>
		/// <param name="callingAssembly">The assembly in which the exception occurs.</param>
		protected void Initialize( Assembly callingAssembly )
		{
			// Resolved on every construction. With no managed entry point this becomes the caller
			// of GetMainAssembly, which from Initialize is this assembly.
			Assembly mainAssembly = GetMainAssembly( );

			// Initialize the assembly variables
			if( mainAssembly != null )
			{
				this.assemblyFullName = mainAssembly.FullName;
				this.assemblyFileName = mainAssembly.CodeBase.Replace( "file:///", string.Empty );
			}
			else
			{
				this.assemblyFullName = string.Empty;
				this.assemblyFileName = string.Empty;
			}

			// Initialize the calling assembly variables
			if( callingAssembly == null )
			{
				this.callingAssemblyFileName = string.Empty;
				this.lastModifiedTime        = string.Empty;
				this.callingAssemblyVersion  = string.Empty;
				this.fullName                = string.Empty;
			}
			else
			{
				this.callingAssemblyFileName = callingAssembly.CodeBase.Replace( "file:///", string.Empty );
				// Shows DateTime.MaxValue when the file time cannot be read; see
				// GetAssemblyFileTime.
				this.lastModifiedTime        = GetAssemblyFileTime( callingAssembly ).ToString( );
				this.callingAssemblyVersion  = callingAssembly.GetName( ).Version.ToString( );
				this.fullName                = callingAssembly.FullName;
			}
		}

		/// <summary>
		///	Returns the <see cref="Assembly"/> that is the first assembly loaded in the current application domain.
		/// </summary>
		/// <returns>The first assembly loaded in the current application domain.</returns>
		protected static Assembly GetMainAssembly( )
		{
			// Null when the process was started from unmanaged code, for example under some hosts
			// or test runners.
			Assembly entryAssembly = Assembly.GetEntryAssembly( );
			
			if( entryAssembly == null)
			{
				// The calling assembly here is whichever assembly invoked this method.
				return Assembly.GetCallingAssembly( );
			}

			return entryAssembly;
		}
		
		/// <summary>
		///	Returns the date and time the specified file was last modified.
		/// </summary>
		/// <returns>A <see cref="DateTime"/> structure set to the date and time the specified file was last written to.</returns>
		protected static DateTime GetAssemblyFileTime( Assembly assembly )
		{
			// Location is empty for dynamic or in-memory assemblies, and file access can fail. Any
			// such failure is swallowed.
			try
			{
				return System.IO.File.GetLastWriteTime( assembly.Location );
			}
			catch
			{
				// A sentinel value: a date this far ahead means "unknown", not a real write time.
				return DateTime.MaxValue;
			}
		}
		#endregion
	}
}
