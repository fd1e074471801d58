using System;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Licensing
{
	/// <summary>public class <c>LicenseExpiredException</c></summary>
	public class LicenseExpiredException : BaseException
	{
		//
		//	ctor
		//
		/// <summary>Initializes a new instance of the <see cref="LicenseExpiredException"/> class.</summary>
		public LicenseExpiredException() :
			this("Lizenz läuft ab", null, System.Reflection.Assembly.GetCallingAssembly(), true)
		{
		}
		/// <summary>Initializes a new instance of the <see cref="LicenseExpiredException"/> class.</summary>
		/// <param name="message">The message that describes the error.</param>
		public LicenseExpiredException(string message) :
			this(message, null, System.Reflection.Assembly.GetCallingAssembly(), true) {
		}
		/// <summary>Initializes a new instance of the <see cref="LicenseExpiredException"/> class.</summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="inner">The exception that is the cause of the current exception. If the innerException parameter is not a null reference, the current exception is raised in a catch block that handles the inner exception.</param>
		public LicenseExpiredException(string message, Exception inner) :
			this(message, inner, System.Reflection.Assembly.GetCallingAssembly(), true) {
		}
		/// <summary>Initializes a new instance of the <see cref="LicenseExpiredException"/> class.</summary>
		/// <param name="message">The message that describes the error.</param>
		/// <param name="inner">The exception that is the cause of the current exception. If the innerException parameter is not a null reference, the current exception is raised in a catch block that handles the inner exception.</param>
		/// <param name="assembly">The calling assembly.</param>
		/// <param name="logException">Flag indicating whether to log the exception.</param>
		internal LicenseExpiredException(string message, Exception inner, System.Reflection.Assembly assembly, bool logException) :
			base(message, inner) {
			// set exception info
			this.Initialize(assembly);
			// log exception
			if (logException)
				Logging.Log(null, this.Message, LoggingType.Information);
		}
	}
}
