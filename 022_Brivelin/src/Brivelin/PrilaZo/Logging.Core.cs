using System;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.PrilaZo.Serialization;
using Brivelin.PrilaZo.IO;

namespace Brivelin.PrilaZo
{
	/// <summary>
	/// Provides logging functionality and utilities.
	/// </summary>
	public sealed class Logging
	{
		//--- Private fields ---
        /// <summary>
        /// Holds the writer object to use for writing log entries.
        /// </summary>
        static LogWriter logWriter;

		// String we will display if the value we are printing is
		// null or empty.
		private const string NOT_ASSIGNED_STRING = "<not assigned>";

        // Log entries displayed in text-based presentations begin and end with
        // these strings.
        private const string LOG_ENTRY_HEADER = ">>>------------------------------";
        private const string LOG_ENTR_FORMAT_HEADER = ">>> {0}";
        private const string LOG_ENTRY_FOOTER = "------------------------------<<<";


		//---- Private constructors ------

		/// <summary>
		/// Private constructor so no one can instantiate us.
		/// </summary>
		/// <remarks>
		/// All methods are static.
		/// </remarks>
		private Logging()
		{
		}


        //---- Internal static methods ----

        /// <summary>
        /// Replaces the newline sequences in the string with the OS-specific newline.
        /// </summary>
        static internal string FormatNewLines( string s )
        {
            // Any exception during replacement returns the input unchanged instead of propagating.
            try
            {
                // A null input returns an empty string, not the input.
                if ( s == null )
                    return("");

                string formattedString = 
                    s.Replace(Strings.Model.L(3417), Strings.Model.L(3434));

                if ( formattedString != null )
                    return formattedString;

                return s;
            }
            catch
            {
                return(s);
            }
        }

        /// <summary>
        /// The text a log writer stores for an entry; an empty entry is shown as not assigned.
        /// </summary>
        static internal string LogEntryToString( string logEntry )
        {
            return String.IsNullOrEmpty( logEntry ) ? NOT_ASSIGNED_STRING : logEntry;
        }

        //---- Public static methods ----


        /// <summary>
        /// Prints a simple log message.
        /// </summary>
        /// <param name="sender">Who called us? Try to pass reference to <c>this</c>.</param>
        /// <param name="message">Message.</param>
        static public void Log(object sender, string message)
        { 
            Logging.Log( sender, message, LoggingType.Unspecified );
        }

        /// <summary>
        /// Prints a simple log message.
        /// </summary>
        /// <param name="sender">Who called us? Try to pass reference to <c>this</c>.</param>
        /// <param name="message">Message.</param>
        /// <param name="logType">What type of message is this?</param>
        static public void Log(object sender, string message, LoggingType logType)
        { 
            Logging.Log( sender, Strings.Model.L(3449), message, logType );
        }

		/// <summary>
		/// Logs a message.
		/// </summary>
		/// <param name="sender">Who called us? Try to pass reference to <c>this</c>.</param>
		/// <param name="method">What method called us? (use method name).</param>
		/// <param name="message">Message.</param>
		/// <param name="logType">What type of message is this?</param>
        static public void Log(object sender, string method, string message, LoggingType logType)
        {
            // Every entry point takes this same lock, so a whole entry is written between
            // InitializeLogEntries and FinalizeLogEntries without lines from another thread in
            // between.
            lock ( typeof( LogWriter ))
            {
                try
                {
                    LogWriter.InitializeLogEntries();

                    LogWriter.WriteLine( Strings.Model.L(3478) );

                    // The timestamp uses local time from DateTime.Now.
                    LogWriter.WriteLine
                        ( String.Format( Strings.Model.L(3545), DateTime.Now ) );

                    LogWriter.WriteLine( Strings.Model.L(3478) );

                    // A null sender writes a placeholder instead of throwing.
                    LogWriter.WriteLine(
                        String.Format( Strings.Model.L(3560), ( sender != null ) 
                            ? ( sender.GetType().FullName ) : ( Strings.Model.L(3449) ) ) );

                    LogWriter.WriteLine( String.Format( Strings.Model.L(3583), method ) );

                    LogWriter.WriteLine( String.Format( Strings.Model.L(3606),
                        Environment.NewLine,
                        message ) );

                    // Only at Verbose level is the current call stack written;
                    // Environment.StackTrace includes the logging frames themselves.
                    if ( GlobalConfig.LoggingLevel == 
                        LoggingLevelType.Verbose )
                    {
                        LogWriter.WriteLine( 
                            String.Format( 
                                Strings.Model.L(3635), 
                                Environment.NewLine, 
                                Environment.StackTrace ));
                    }

                    LogWriter.WriteLine( Strings.Model.L(3670) );
                }
                finally
                {
                    // Runs even if a write throws, so each InitializeLogEntries is always paired
                    // with a FinalizeLogEntries.
                    LogWriter.FinalizeLogEntries();
                }
            }
        }


		/// <summary>
		/// Logs an exception.
		/// </summary>
		/// <param name="sender">Who called us? Try to pass reference to <c>this</c>.</param>
		/// <param name="method">What method called us? (use method name).</param>
		/// <param name="exception">Exception object.</param>
		/// <param name="logType">What type of message is this?</param>
        static public void Log(object sender, string method, Exception exception, LoggingType logType)
        {
            // Same lock and entry framing as the message overload; the exception's own message
            // takes the place of the message text.
            lock ( typeof( LogWriter ))
            {
                try
                {
                    LogWriter.InitializeLogEntries();

                    LogWriter.WriteLine( Strings.Model.L(3478) );

                    LogWriter.WriteLine
                        ( String.Format( Strings.Model.L(3545), DateTime.Now ) );

                    LogWriter.WriteLine( Strings.Model.L(3478) );

                    LogWriter.WriteLine(
                        String.Format( Strings.Model.L(3560), ( sender != null ) 
                            ? ( sender.GetType().FullName ) : ( Strings.Model.L(3449) ) ) );

                    LogWriter.WriteLine( String.Format( Strings.Model.L(3583), method ) );

                    LogWriter.WriteLine( String.Format( Strings.Model.L(3606),
                        Environment.NewLine,
                        exception.Message ) );

                    // FileNotFoundException also carries the missing file name and, at Verbose
                    // level, the fusion log.
                    System.IO.FileNotFoundException fnf = 
                        exception as System.IO.FileNotFoundException;

                    if ( fnf != null )
                    {
                        LogWriter.WriteLine( String.Format( Strings.Model.L(3737), 
                            fnf.FileName ) );
                    }

                    // The top-level message is already written above; only the inner chain is
                    // printed here.
                    if ( exception.InnerException != null )
                        Logging.PrintException( exception.InnerException );

                    Logging.PrintConfigVersions( exception );

                    if ( GlobalConfig.LoggingLevel == 
                        LoggingLevelType.Verbose )
                    {
                        // Writes the exception's own stack trace, not the current one.
                        LogWriter.WriteLine( 
                            String.Format( 
                                Strings.Model.L(3635), 
                                Environment.NewLine, 
                                exception.StackTrace ));

                        if ( fnf != null )
                            LogWriter.WriteLine( String.Format( Strings.Model.L(3756), 
                                Environment.NewLine, fnf.FusionLog ) );
                    }

                    LogWriter.WriteLine( Strings.Model.L(3670) );
                }
                finally
                {
                    LogWriter.FinalizeLogEntries();
                }
            }
        }

        /// <summary>
        /// Writes each member stored in the SerializationInfo, then version details from the
        /// streaming context when one is supplied.
        /// </summary>
        static public void LogSerilizationData(object sender, SerializationInfo info, 
            StreamingContext context)
        {
            lock ( typeof( LogWriter ))
            {
                try
                {
                    LogWriter.InitializeLogEntries();

                    LogWriter.WriteLine( Strings.Model.L(3478) );

                    LogWriter.WriteLine
                        ( String.Format( Strings.Model.L(3545), DateTime.Now ) );

                    LogWriter.WriteLine( Strings.Model.L(3478) );

                    LogWriter.WriteLine(
                        String.Format( Strings.Model.L(3560), ( sender != null ) 
                            ? ( sender.GetType().FullName ) : ( Strings.Model.L(3449) ) ) );

                    // A null info skips the member list but still writes the context details.
                    if ( info != null )
                    {
                        LogWriter.WriteLine("");
                        LogWriter.WriteLine( String.Format( 
                            Strings.Model.L(3789), info.MemberCount ) );

                        SerializationInfoEnumerator enumerator = info.GetEnumerator();

                        while ( enumerator.MoveNext() )
                        {
                            SerializationEntry entry = enumerator.Current;

                            // Each member is written with its name, full type name and value.
                            LogWriter.WriteLine( String.Format(
                                Strings.Model.L(3854),
                                entry.Name, 
                                entry.ObjectType.FullName,
                                entry.Value ) );
                        }
                    }

                    // Only a SerializationContext carries version details; any other context
                    // object, or none, writes no version block.
                    SerializationContext sContext = 
                        context.Context as SerializationContext;

                    if ( sContext != null )
                    {
                        LogWriter.WriteLine("");
                        LogWriter.WriteLine( 
                            String.Format( Strings.Model.L(3887), 
                                sContext.FileVersionHigh, 
                                sContext.FileVersionLow ) );

                        if ( sContext.CurrentLoader != null )
                        {
                            // A loader implementing IBrivelinLoader also writes its version pair;
                            // any other loader writes only its name.
                            IBrivelinLoader loader = 
                                sContext.CurrentLoader as IBrivelinLoader;

                            if ( loader != null )
                            {
                                LogWriter.WriteLine( 
                                    String.Format( Strings.Model.L(3976),
                                        loader.Name, 
                                        loader.VersionHigh, 
                                        loader.VersionLow ) );
                            }
                            else
                            {
                                LogWriter.WriteLine(
                                    String.Format( Strings.Model.L(4021),
                                        sContext.CurrentLoader.Name ) );
                            }
                        }

                        if ( sContext.CurrentWriter != null )
                        {
                            // Same rule as for the loader: version pair only for IBrivelinWriter,
                            // otherwise just the name.
                            IBrivelinWriter writer = 
                                sContext.CurrentWriter as IBrivelinWriter;

                            if ( writer != null )
                            {
                                LogWriter.WriteLine( 
                                    String.Format( Strings.Model.L(4080),
                                        writer.Name, 
                                        writer.VersionHigh, 
                                        writer.VersionLow ) );
                            }
                            else
                            {
                                LogWriter.WriteLine(
                                    String.Format( Strings.Model.L(4125),
                                        sContext.CurrentWriter.Name ) );
                            }
                        }
                    }

                    LogWriter.WriteLine( Strings.Model.L(3670) );
                }
                finally
                {
                    LogWriter.FinalizeLogEntries();
                }
            }
        }



		/// <summary>
		/// Prints an exception and its inner exceptions, if any.
		/// </summary>
		/// <param name="exception">Exception to print.</param>
        static void PrintException( Exception exception )
        {
            // Recursion stops at the innermost exception.
            if ( exception == null )
                return;

            LogWriter.WriteLine( 
                String.Format( Strings.Model.L(4184), 
                    Environment.NewLine, 
                    exception.GetType(), 
                    exception.Message ));

            if ( exception.InnerException != null )
                Logging.PrintException( exception.InnerException );
        }



		/// <summary>
		/// Walks the stack trace of an exception and its inner exceptions.
		/// </summary>
		/// <param name="exception">Exception to examine.</param>
        static void PrintExceptionToConsole( Exception exception )
        {
            Logging.PrintExceptionToConsole( exception, "" );
        }


		/// <summary>
		/// Walks the stack trace of an exception and its inner exceptions,
		/// splitting each frame into method name, file name and line number.
		/// </summary>
		/// <param name="exception">Exception to examine.</param>
		/// <param name="indent">Indent level.</param>
        static void PrintExceptionToConsole( Exception exception, string indent )
        {
            string starLine = new string( '*', 80 );

            // Inner exceptions are walked first, each one level of indent deeper.
            if ( exception.InnerException != null )
                Logging.PrintExceptionToConsole( exception.InnerException, indent + Strings.Model.L(4225) );

            if ( !String.IsNullOrEmpty( exception.StackTrace ) )
            {
                foreach ( string trace in 
                    exception.StackTrace.Split( new string[] { Strings.Model.L(4230) }, 
                        StringSplitOptions.RemoveEmptyEntries ) )
                {
                    if ( !String.IsNullOrEmpty( trace.Trim() ) )
                    { 
                        string[] parts =     
                            trace.Trim().Split( 
                                new string[] { Strings.Model.L(4239) },             
                                StringSplitOptions.RemoveEmptyEntries );

                        string methodName = parts[0];               

                        if ( parts.Length == 2 )
                        {
                            parts = parts[1].Trim().Split( 
                                new string[] { Strings.Model.L(4248) },         
                                StringSplitOptions.RemoveEmptyEntries );

                            string fileName = parts[0];

                            int lineNumber =
                                Int32.Parse( parts[1] );
                        }
                    }
                }
            }

        }

		/// <summary>
		/// Hook for printing the serialized versions of a serialized .Net object.
		/// Writes nothing.
		/// </summary>
		/// <param name="exception">Exception object, serialized by .Net.</param>
        static void PrintConfigVersions( Exception exception )
        {
        }

        /// <summary>
        /// Creates a LogFileWriter on first use; every later call returns that same instance.
        /// </summary>
        static LogWriter LogWriter
        {
            get
            {
                if ( logWriter == null )
                {
			        lock ( typeof( LogWriter ) )
			        {
                        logWriter = new LogFileWriter();
			        }
                }
                
                return logWriter;
            }
        }
	}


	/// <summary>
	/// Base class for writing log entries.
	/// </summary>
    public abstract class LogWriter
    {
        /// <summary>
        /// Called by the logging mechanism once before any calls to <see cref="WriteLine"/>.
        /// </summary>
        public abstract void InitializeLogEntries();

        /// <summary>
        /// Called by the logging mechanism one or more times after <see cref="InitializeLogEntries"/>
        /// is called and before <see cref="FinalizeLogEntries"/>.
        /// </summary>
        /// <param name="logEntry">String to write out.</param>
        public abstract void WriteLine(String logEntry);

        /// <summary>
        /// Called by the logging mechanism once after any calls to <see cref="WriteLine"/> have
        /// have taken place.
        /// </summary>
        public abstract void FinalizeLogEntries();
    }






	/// <summary>
	/// Provides a container class for tooltip information.
	/// </summary>
    [Serializable]
    public class ObjectToolTipInfo : ISerializable, IDisposable
    {
		/// <summary>
		/// The serialization version of this class.
		/// </summary>
		/// <remarks>
		/// Serves differently than a typical version field - this is the
		/// version of ObjectToolTipInfo itself, not the owning API.
		/// </remarks>
        private int infoVersion;
        private string toolTipTitle;
        private string toolTipText;
        private System.Drawing.Image toolTipImage;
        private object tag;

        /// <summary>
        /// Tracks whether this object has been disposed of.
        /// </summary>
        private bool disposed;

		/// <summary>
		/// Current serialization version number for deserialization
		/// and loading.
		/// </summary>
        private const int VERSION_LATEST = 0;


		/// <summary>
		/// Basic constructor.
		/// </summary>
		/// <remarks>
		/// Sets the default values for this class.
		/// </remarks>
        public ObjectToolTipInfo()
        {
            // A new instance starts with empty strings rather than null, so IsEmpty is true.
            this.infoVersion    = 0;
            this.toolTipTitle   = String.Empty;
            this.toolTipText    = String.Empty;
            this.toolTipImage   = null;
            this.tag            = null;
        }


		/// <summary>
		/// Creates an object in a serialization state - created from
		/// the deserialization constructor.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		/// <remarks>
		/// This constructor type is invoked from within .Net when deserializing
		/// an object of this class.
		/// </remarks>
        protected ObjectToolTipInfo( SerializationInfo info, 
            StreamingContext context )
        {
            // Keys must match those written in GetObjectData. Tag is never serialized, so it comes
            // back null.
            this.infoVersion        =
                info.GetInt32( Strings.Model.L(4257) );

            this.toolTipTitle       =
                info.GetString( Strings.Model.L(4280) );

            this.toolTipText        = 
                info.GetString( Strings.Model.L(4305) );

            this.toolTipImage       = 
                (System.Drawing.Image) info.GetValue( Strings.Model.L(4328), 
                    typeof( System.Drawing.Image ) );
        }


		/// <summary>
		/// Gets or sets the title of the tooltip.
		/// </summary>
        public string ToolTipTitle
        {
            get { return( this.toolTipTitle ); }
            set { this.toolTipTitle = value; }
        }

		/// <summary>
		/// Gets or sets the text of the tooltip.
		/// </summary>
        public string ToolTipText
        {
            get { return( this.toolTipText ); }
            set { this.toolTipText = value; }
        }

		/// <summary>
		/// Gets or sets the image of the tooltip.
		/// </summary>
        public System.Drawing.Image ToolTipImage
        {
            get { return( this.toolTipImage ); }
            set         
            {
                // The previous image is disposed when a new one is set, so callers must not keep
                // using an image they have replaced. Assigning the same image again keeps it.
                if ( this.toolTipImage != null && this.toolTipImage != value )
                    this.toolTipImage.Dispose();

                this.toolTipImage = value; 
            }
        }

		/// <summary>
		/// Gets whether or not this tooltip information object is empty.
		/// </summary>
        public bool IsEmpty
        {
            get 
            { 
                // Tag is not considered; an object holding only a Tag still counts as empty.
                return( String.IsNullOrEmpty(this.toolTipTitle) &&
                    String.IsNullOrEmpty(this.toolTipText) && 
                    this.toolTipImage == null ); 
            }
        }

		/// <summary>
		/// Gets or sets a user object that is stored with this tooltip information object.
		/// </summary>
        public object Tag 
        { 
            get
            {
                return( this.tag );
            }
            set
            {
                this.tag = value;
            }
        }





		//---- Protected methods ----

		/// <summary>
		/// Internal dispose method. Called from the public <see cref="Dispose()"/> method.
		/// </summary>
		/// <param name="disposing">
		/// If true, we're actually trying to dispose of this class and need 
		/// to release resources and set the disposed flag to true.
		/// </param>
		/// <remarks>
		/// This uses the dispose pattern.
		/// </remarks>
        protected virtual void Dispose(bool disposing)
        {
            // Repeated calls dispose the image at most once.
            if ( !this.disposed )
            {
                if ( disposing )    // Called from Dispose method, not the finalizer
                {
                    // Cleanup resources
                    if ( this.toolTipImage != null )
                    {
                        // Null after dispose, so a later ToolTipImage get returns null rather than
                        // a disposed image.
                        this.toolTipImage.Dispose();
                        this.toolTipImage = null;
                    }
                }
            }

            this.disposed = true;
        }


        //---- Implementation of IDisposable ----

		/// <summary>
		/// Public dispose method.
		/// </summary>
		/// <remarks>
		/// Called by objects or code wishing to dispose of this object.
		/// 
		/// This uses the dispose pattern.
		/// </remarks>
        public void Dispose()
        {
            Dispose(true);
        }





		//---- Implementation of ISerializable ----

		/// <summary>
		/// Used to serialize this object.
		/// </summary>
		/// <param name="info">Stores the information on an object that is being serialized.</param>
		/// <param name="context">Describes the source and destination of the information serialized.</param>
        public virtual void GetObjectData( SerializationInfo info, 
            StreamingContext context )
        {
            // Always stamps the latest version before writing, whatever version was read in.
            this.infoVersion = VERSION_LATEST;

            info.AddValue( Strings.Model.L(4257), this.infoVersion );
            info.AddValue( Strings.Model.L(4280), this.toolTipTitle );
            info.AddValue( Strings.Model.L(4305), this.toolTipText );
            info.AddValue( Strings.Model.L(4328), this.toolTipImage );
        }
    }
}
