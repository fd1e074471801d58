using System;
using System.Reflection;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// A common I/O exception.
	/// </summary>
	public class BaseIOException : BaseException
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public BaseIOException()
			: this(string.Empty, null, 
                Assembly.GetCallingAssembly(), true)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">An error message</param>
		public BaseIOException(string message)
			: this(message, null,
                Assembly.GetCallingAssembly(), true)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">A custom message</param>
		/// <param name="inner">An inner exception</param>
		public BaseIOException(string message, 
			Exception inner) : this(message, inner,
                Assembly.GetCallingAssembly(), true)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">A custom message</param>
		/// <param name="inner">An inner exception</param>
		/// <param name="caller">The calling assembly</param>
		/// <param name="log">If set to true log the exception.</param>
		internal BaseIOException(string message, 
			Exception inner, Assembly caller, bool log)
			: base(message, inner, caller, false)
		{
			// Log if necessary
			if (log) 
				Logging.Log(null, Message, LoggingType.ExceptionThrown);
		}
		
		#endregion // Constructors        
	}
}
