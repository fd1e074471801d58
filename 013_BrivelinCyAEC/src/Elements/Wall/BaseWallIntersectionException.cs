/*
 * Exception for wall intersection errors. Each public constructor forwards the calling assembly
 * and logging enabled, so each public construction writes a log entry.
 */
using System;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Wall
{
  public class BaseWallIntersectionException : BaseException
  {
    #region Constructors

    /// <summary>
    /// Explicit constructor for BaseWallIntersectionException class.
    /// </summary>
    public BaseWallIntersectionException()
      : this(string.Empty, null, System.Reflection.Assembly.GetCallingAssembly(), true)
    { }
    public BaseWallIntersectionException(string message)
      : this(message, null, System.Reflection.Assembly.GetCallingAssembly(), true)
    { }
    public BaseWallIntersectionException(string message, Exception inner)
      : this(message, inner, System.Reflection.Assembly.GetCallingAssembly(), true)
    { }

		#endregion

		#region internal Constructors
    /// <summary>
    /// Only code in the same assembly can reach this constructor and turn off logging by passing
    /// false.
    /// </summary>
    internal BaseWallIntersectionException(string message, Exception inner, System.Reflection.Assembly a, bool log)
      : base(message, inner)
    {
      // Initialize the exception with the main error details
      base.Initialize(a);

      // Runs after Initialize, so the logged text is the Message that the base exception holds.
      if (log)
        // Log operation
        Brivelin.PrilaZo.Logging.Log(null, Message, LoggingType.ExceptionCaught);
    }
    #endregion
  }
}
