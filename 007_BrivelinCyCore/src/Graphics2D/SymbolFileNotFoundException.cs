using System;
using System.Reflection;
using System.Text;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Serialization;

namespace Brivelin.CyCore.Graphics2D
{
	#region SymbolFileNotFoundException

	/// <summary>
	/// An exception that is thrown if a cym-symbol file could not be found.
	/// The exception can be caught if <see cref="BFoil"/> cannot be loaded.
	/// </summary>
	public class SymbolFileNotFoundException : BaseUserException, IDocumentException,
		IChunkedFileException
	{
		#region Constructors
		/// <summary>
		/// Initializes a new instance of the <see cref="SymbolFileNotFoundException"/>
		/// class with a default <see cref="Exception.Message"/> property.
		/// </summary>
		/// <remarks>The <see cref="Exception.Message"/> property will be initialized to:
		/// <CODE>A symbol file could not be found.</CODE></remarks>
		public SymbolFileNotFoundException() : this(
			"A symbol file could not be found.", string.Empty, null,
			Assembly.GetCallingAssembly(), true) 
		{
		}

		/// <summary>
		///  Initializes a new instance of the <see cref="SymbolFileNotFoundException"/>
		///  class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public SymbolFileNotFoundException(string message) : this(
			message, string.Empty, null, Assembly.GetCallingAssembly(), true) 
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SymbolFileNotFoundException"/>
		/// class with a specified error <see cref="Exception.Message"/> and
		/// a reference to the inner exception <see cref="Exception.InnerException"/>
		/// that is the cause of this exception.
		/// </summary>
		/// <remarks>An exception that is thrown as a direct result of a previous
		/// exception should include a reference to the previous exception in the
		/// <see cref="Exception.InnerException"/> property. The InnerException property
		/// returns the same value that is passed into the constructor, or a null
		/// reference (Nothing in Visual Basic) if the InnerException property
		/// does not supply the inner exception value to the constructor.</remarks>
		/// <param name="message">The error <see cref="Exception.Message"/>
		/// message that explains the reason for this exception.</param>
		/// <param name="inner">The exception that is the cause of this exception.
		/// If the innerException parameter is not a null reference 
		/// (Nothing in Visual Basic), the current exception is raised in a catch block 
		/// that handles the inner exception.</param>
		public SymbolFileNotFoundException(string message, Exception inner) : this(
			message, string.Empty, inner, Assembly.GetCallingAssembly(), true) 
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SymbolFileNotFoundException"/>
		/// class.
		/// </summary>
		/// <param name="message">The error <see cref="Exception.Message"/>
		/// message that explains the reason for this exception.</param>
		/// <param name="fileName">The name of the file that could not be found.</param>
		public SymbolFileNotFoundException(
			string message, string fileName) : this(
			message, fileName, null, Assembly.GetCallingAssembly(), true) 
		{
		}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="SymbolFileNotFoundException"/>
		/// class with a specified error <see cref="Exception.Message"/> message
		/// that contains the <paramref name="fileName"/>, and a reference to the inner
		/// exception <see cref="Exception.InnerException"/> that is the cause of
		/// this exception.
		/// </summary>
		/// <param name="message">The error <see cref="Exception.Message"/> message
		/// that explains the reason for this exception.</param>
		/// <param name="fileName">The name of the file that could not be found.</param>
		/// <param name="inner">The exception that is the cause of this exception.
		/// If the innerException parameter is not a null reference 
		/// (Nothing in Visual Basic), the current exception is raised in a catch block 
		/// that handles the inner exception.</param>
		public SymbolFileNotFoundException(string message, 
			string fileName, Exception inner) : this(
			message, fileName, inner, Assembly.GetCallingAssembly(), true) 
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SymbolFileNotFoundException"/>
		/// class.
		/// </summary>
		/// <param name="message">The error <see cref="Exception.Message"/>
		/// message that explains the reason for this exception.</param>
		/// <param name="fileName">The name of the file that could not be found.</param>
		/// <param name="inner">The exception that is the cause of this exception.</param>
		/// <param name="callingAssembly">Provides the assembly where the source
		/// property should de initialized (when requested)</param>
		/// <param name="logException">Indicates if the exception should
		/// be logged.</param>
		internal SymbolFileNotFoundException(string message, string fileName,
			Exception inner, Assembly callingAssembly, 
			bool logException) : 
			base(message, string.Format(ResourceHelper.GetString(
			"strSymbolFileNotFoundDetails"), fileName), inner)
		{
			// The file name is stored apart from the message so FileName and ToString can show it
			// alone.
			this.fileName = fileName;
			// Initialize gets the assembly of the public constructor's caller, which
			// Assembly.GetCallingAssembly returns when each public overload forwards here.
			Initialize(callingAssembly);
			// Every public constructor passes true, so each such exception is logged as a warning
			// when created.
			if (logException)
			{
				Logging.Log(null, Message, LoggingType.Warning);
			}
		}
		#endregion Constructors

		#region Overloaded ToString
		/// <summary>
		/// The file name is added after the base text so logs show which symbol file was missing.
		/// </summary>
		public override string ToString()
		{
			StringBuilder sb = new StringBuilder(base.ToString ());
			StringBuilder tmpsb = sb.AppendFormat("file = {0}{1}", FileName, 
				Environment.NewLine);
			return sb.ToString();
		}
		#endregion Overloaded ToString

		#region Properties
		/// <summary>
		/// Gets the name of the file that could not be located.
		/// contains the name of the file that could not be located.
		/// </summary>
		public string FileName	{	get {return fileName;}	}

		/// <summary>
		/// Gets or sets the <see cref="FileChunk"/> this exception is 
		/// involved with.
		/// </summary>
		public FileChunk FileChunk
		{
			get {return fileChunk;}
			set {fileChunk = value;}
		}

		/// <summary>
		/// Gets or sets the symbol (<see cref="BFoil"/>) this exception is 
		/// involved with.
		/// </summary>
		public BFoil Foil
		{
			get {return foil;}
			set {foil = value;}
		}
		#endregion Properties

		#region Data Members
		private readonly string fileName;
		private FileChunk fileChunk;
		private BFoil foil;
		#endregion Data Members
	}
	#endregion SymbolFileNotFoundException
}
