/*
 * Exception raised for interpolation errors; the public constructors pass the caller's assembly
 * and a true log flag to the internal constructor.
 */
using System;
using System.Reflection;
using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Interpolation
{
	public class InterpolationException : BaseException
	{
		public InterpolationException() : this(string.Empty, null, Assembly.GetCallingAssembly(), true)
		{
		}

		public InterpolationException(String message) : this(message, null, Assembly.GetCallingAssembly(), true)
		{
		}

		public InterpolationException(String message, Exception inner) : this(message, inner, Assembly.GetCallingAssembly(), true)
		{
		}

		internal InterpolationException(String message, Exception inner, Assembly callingAssembly, Boolean log) : base(message, inner)
		{
			Initialize(callingAssembly);
			// Logging happens after Initialize, and only when the flag is set, so internal callers
			// can pass false to skip it.
			if (log)
			{
				Logging.Log(null, base.Message, LoggingType.Error);
			}
		}
	}
}
