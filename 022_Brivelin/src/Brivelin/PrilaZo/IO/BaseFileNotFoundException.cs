using System;
using System.Text;
using System.Reflection;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// A file I/O exception.
	/// </summary>
	public class BaseFileNotFoundException : BaseException
	{
        #region Members

        /// <summary>
		/// Name of the invalid file.
		/// </summary>
		private string fileName = string.Empty;

        #endregion // Members

        #region Constructors

        /// <summary>
		/// Constructor
		/// </summary>
		public BaseFileNotFoundException()
			: this(string.Empty, string.Empty, null, 
                Assembly.GetCallingAssembly(),
                true)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">An error message</param>
		public BaseFileNotFoundException(string message)
			: this(message, string.Empty, null,
                Assembly.GetCallingAssembly(), true)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">A custom message</param>
		/// <param name="inner">An inner exception</param>
		public BaseFileNotFoundException(string message, 
			Exception inner) : this(message, string.Empty, inner,
                Assembly.GetCallingAssembly(), true)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">A custom message</param>
		/// <param name="fileName">Name of the invalid file</param>
		public BaseFileNotFoundException(string message, 
			string fileName) : this(message, fileName, null,
                Assembly.GetCallingAssembly(), true) 
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">A custom message</param>
		/// <param name="fileName">Name of the invalid file</param>
		/// <param name="inner">An inner exception</param>
		public BaseFileNotFoundException(string message, 
			string fileName, Exception inner) : this(message, fileName, inner,
                Assembly.GetCallingAssembly(), true) 
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message">A custom message</param>
		/// <param name="fileName">Name of the invalid file</param>
		/// <param name="inner">An inner exception</param>
		/// <param name="caller">The calling assembly</param>
		/// <param name="log">If set to true log the exception.</param>
		internal BaseFileNotFoundException(string message, 
			string fileName, Exception inner, Assembly caller, bool log)
			: base(message, inner, caller, false)
		{
			this.fileName = fileName;

			// Log if necessary
			if (log) 
				Logging.Log(null, Message, LoggingType.ExceptionThrown);
		}

        #endregion // Constructors
        #region Methods

        /// <summary>
		/// Returns the string representation of this instance
		/// </summary>
		/// <returns>A string value</returns>
		public override string ToString() 
		{
			StringBuilder sb = new StringBuilder(base.ToString());
			sb.AppendFormat(
				Strings.strSepNameValueFormat, FileName, 
				Environment.NewLine);

            return sb.ToString();
		}

        #endregion // Methods
        #region Properties

        /// <summary>
		/// The file name
		/// </summary>
		public string FileName
		{
			get { return this.fileName; }
		}

		#endregion // Properties
	}
}
